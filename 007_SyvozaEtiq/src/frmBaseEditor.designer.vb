<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditor
    Inherits Syvoza.slBase.frmBaseDlg

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseEditor))
        Me.pnlTool = New System.Windows.Forms.Panel
        Me.tbControls = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.btSelect = New C1.Win.C1Command.C1Command
        Me.btLabel = New C1.Win.C1Command.C1Command
        Me.btBarCode = New C1.Win.C1Command.C1Command
        Me.btImage = New C1.Win.C1Command.C1Command
        Me.btLine = New C1.Win.C1Command.C1Command
        Me.btProductMenu = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.cmdMag = New C1.Win.C1Command.C1Command
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink
        Me.cmdInitialesMag = New C1.Win.C1Command.C1Command
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink
        Me.cmdIdArt = New C1.Win.C1Command.C1Command
        Me.C1CommandLink16 = New C1.Win.C1Command.C1CommandLink
        Me.cmdEAN = New C1.Win.C1Command.C1Command
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFourn = New C1.Win.C1Command.C1Command
        Me.C1CommandLink17 = New C1.Win.C1Command.C1CommandLink
        Me.cmdCodeFourn = New C1.Win.C1Command.C1Command
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.cmdModel = New C1.Win.C1Command.C1Command
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        Me.cmdCat = New C1.Win.C1Command.C1Command
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSCat = New C1.Win.C1Command.C1Command
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.cmdCoul = New C1.Win.C1Command.C1Command
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.cmdCoulToto = New C1.Win.C1Command.C1Command
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.cmdTaille = New C1.Win.C1Command.C1Command
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.cmdLong = New C1.Win.C1Command.C1Command
        Me.C1CommandLink23 = New C1.Win.C1Command.C1CommandLink
        Me.cmdObs = New C1.Win.C1Command.C1Command
        Me.C1CommandLink19 = New C1.Win.C1Command.C1CommandLink
        Me.cmdCrit = New C1.Win.C1Command.C1Command
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink
        Me.cmdPV = New C1.Win.C1Command.C1Command
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink
        Me.cmdPVS = New C1.Win.C1Command.C1Command
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdPourcentRemise = New C1.Win.C1Command.C1Command
        Me.C1CommandLink41 = New C1.Win.C1Command.C1CommandLink
        Me.cmdPR1 = New C1.Win.C1Command.C1Command
        Me.C1CommandLink42 = New C1.Win.C1Command.C1CommandLink
        Me.cmdPR2 = New C1.Win.C1Command.C1Command
        Me.C1CommandLink43 = New C1.Win.C1Command.C1CommandLink
        Me.cmdPR3 = New C1.Win.C1Command.C1Command
        Me.C1CommandLink44 = New C1.Win.C1Command.C1CommandLink
        Me.cmdPR4 = New C1.Win.C1Command.C1Command
        Me.C1CommandLink45 = New C1.Win.C1Command.C1CommandLink
        Me.cmdPR5 = New C1.Win.C1Command.C1Command
        Me.C1CommandLink18 = New C1.Win.C1Command.C1CommandLink
        Me.cmdPVMin = New C1.Win.C1Command.C1Command
        Me.C1CommandLink20 = New C1.Win.C1Command.C1CommandLink
        Me.cmdPACode = New C1.Win.C1Command.C1Command
        Me.C1CommandLink21 = New C1.Win.C1Command.C1CommandLink
        Me.cmdTxMarque = New C1.Win.C1Command.C1Command
        Me.C1CommandLink49 = New C1.Win.C1Command.C1CommandLink
        Me.cmdPVUnit = New C1.Win.C1Command.C1Command
        Me.C1CommandLink50 = New C1.Win.C1Command.C1CommandLink
        Me.cmdUnite = New C1.Win.C1Command.C1Command
        Me.C1CommandLink22 = New C1.Win.C1Command.C1CommandLink
        Me.cmdPrintDate = New C1.Win.C1Command.C1Command
        Me.btFidelMenu = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink34 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFidelNumber = New C1.Win.C1Command.C1Command
        Me.C1CommandLink25 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFidelMag = New C1.Win.C1Command.C1Command
        Me.C1CommandLink26 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFidelIntitule = New C1.Win.C1Command.C1Command
        Me.C1CommandLink24 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFidelNom = New C1.Win.C1Command.C1Command
        Me.C1CommandLink27 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFidelPrenom = New C1.Win.C1Command.C1Command
        Me.C1CommandLink35 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFidelNomComplet = New C1.Win.C1Command.C1Command
        Me.C1CommandLink28 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFidelAdr = New C1.Win.C1Command.C1Command
        Me.C1CommandLink33 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFidelAdr2 = New C1.Win.C1Command.C1Command
        Me.C1CommandLink29 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFidelCP = New C1.Win.C1Command.C1Command
        Me.C1CommandLink30 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFidelVille = New C1.Win.C1Command.C1Command
        Me.C1CommandLink31 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFidelPays = New C1.Win.C1Command.C1Command
        Me.C1CommandLink32 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFidelDateCrea = New C1.Win.C1Command.C1Command
        Me.C1CommandLink36 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFidelNumInterne = New C1.Win.C1Command.C1Command
        Me.C1CommandLink37 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFidelTxRemise = New C1.Win.C1Command.C1Command
        Me.btColisMenu = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink39 = New C1.Win.C1Command.C1CommandLink
        Me.cmdColisNom = New C1.Win.C1Command.C1Command
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.cmdColisCodeSyvoza = New C1.Win.C1Command.C1Command
        Me.C1CommandLink38 = New C1.Win.C1Command.C1CommandLink
        Me.cmdColisEAN = New C1.Win.C1Command.C1Command
        Me.C1CommandLink40 = New C1.Win.C1Command.C1CommandLink
        Me.cmdColisPV = New C1.Win.C1Command.C1Command
        Me.C1CommandLink46 = New C1.Win.C1Command.C1CommandLink
        Me.cmdColisGrille = New C1.Win.C1Command.C1Command
        Me.C1CommandLink47 = New C1.Win.C1Command.C1CommandLink
        Me.cmdColisColisage = New C1.Win.C1Command.C1Command
        Me.C1CommandLink48 = New C1.Win.C1Command.C1CommandLink
        Me.cmdColisPRCode = New C1.Win.C1Command.C1Command
        Me.C1CommandLink51 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFirstArtColis = New C1.Win.C1Command.C1Command
        Me.cmdZoomPlus = New C1.Win.C1Command.C1Command
        Me.cmdZoomMoins = New C1.Win.C1Command.C1Command
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdSelection = New C1.Win.C1Command.C1CommandLink
        Me.cmdLabel = New C1.Win.C1Command.C1CommandLink
        Me.cmdBarCode = New C1.Win.C1Command.C1CommandLink
        Me.cmdImage = New C1.Win.C1Command.C1CommandLink
        Me.cmdLinkProductMenu = New C1.Win.C1Command.C1CommandLink
        Me.cmdLinkFidelMenu = New C1.Win.C1Command.C1CommandLink
        Me.cmdLinkColisMenu = New C1.Win.C1Command.C1CommandLink
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.chkTestMaxSize = New System.Windows.Forms.CheckBox
        Me.btCancel = New System.Windows.Forms.Button
        Me.btOK = New System.Windows.Forms.Button
        Me.pnlProperties = New System.Windows.Forms.Panel
        Me.lblPropertyTitle = New System.Windows.Forms.Label
        Me.UcEtiq1 = New Syvoza.slEtiq.ucEtiq
        Me.cmdEmplacement = New C1.Win.C1Command.C1Command
        Me.C1CommandLink52 = New C1.Win.C1Command.C1CommandLink
        Me.pnlTool.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlButtons.SuspendLayout()
        Me.pnlProperties.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTool
        '
        Me.pnlTool.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlTool.Controls.Add(Me.tbControls)
        resources.ApplyResources(Me.pnlTool, "pnlTool")
        Me.pnlTool.Name = "pnlTool"
        '
        'tbControls
        '
        resources.ApplyResources(Me.tbControls, "tbControls")
        Me.tbControls.BackColor = System.Drawing.Color.Silver
        Me.tbControls.ButtonLookEnforceHorz = True
        Me.tbControls.ButtonLookEnforceVert = True
        Me.tbControls.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.Text
        Me.tbControls.CommandHolder = Me.C1CommandHolder1
        Me.tbControls.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.cmdSelection, Me.cmdLabel, Me.cmdBarCode, Me.cmdImage, Me.cmdLinkProductMenu, Me.cmdLinkFidelMenu, Me.cmdLinkColisMenu})
        Me.tbControls.Horizontal = False
        Me.tbControls.MinButtonSize = 48
        Me.tbControls.Movable = False
        Me.tbControls.Name = "tbControls"
        Me.tbControls.VisualStyle = C1.Win.C1Command.VisualStyle.Classic
        Me.tbControls.WrapText = True
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.btSelect)
        Me.C1CommandHolder1.Commands.Add(Me.btLabel)
        Me.C1CommandHolder1.Commands.Add(Me.btBarCode)
        Me.C1CommandHolder1.Commands.Add(Me.btImage)
        Me.C1CommandHolder1.Commands.Add(Me.btLine)
        Me.C1CommandHolder1.Commands.Add(Me.btProductMenu)
        Me.C1CommandHolder1.Commands.Add(Me.btFidelMenu)
        Me.C1CommandHolder1.Commands.Add(Me.btColisMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdMag)
        Me.C1CommandHolder1.Commands.Add(Me.cmdInitialesMag)
        Me.C1CommandHolder1.Commands.Add(Me.cmdIdArt)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEAN)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFourn)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCodeFourn)
        Me.C1CommandHolder1.Commands.Add(Me.cmdModel)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCrit)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCat)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSCat)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCoul)
        Me.C1CommandHolder1.Commands.Add(Me.cmdTaille)
        Me.C1CommandHolder1.Commands.Add(Me.cmdLong)
        Me.C1CommandHolder1.Commands.Add(Me.cmdObs)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPV)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPVS)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPVMin)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPACode)
        Me.C1CommandHolder1.Commands.Add(Me.cmdTxMarque)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrintDate)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoomPlus)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoomMoins)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFidelNumber)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFidelMag)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFidelIntitule)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFidelNom)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFidelPrenom)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFidelNomComplet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFidelAdr)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFidelAdr2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFidelCP)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFidelVille)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFidelPays)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFidelDateCrea)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFidelNumInterne)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFidelTxRemise)
        Me.C1CommandHolder1.Commands.Add(Me.cmdColisNom)
        Me.C1CommandHolder1.Commands.Add(Me.cmdColisEAN)
        Me.C1CommandHolder1.Commands.Add(Me.cmdColisPV)
        Me.C1CommandHolder1.Commands.Add(Me.cmdColisGrille)
        Me.C1CommandHolder1.Commands.Add(Me.cmdColisColisage)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPR1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPR2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPR3)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPR4)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPR5)
        Me.C1CommandHolder1.Commands.Add(Me.cmdColisPRCode)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPVUnit)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnite)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPourcentRemise)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCoulToto)
        Me.C1CommandHolder1.Commands.Add(Me.cmdColisCodeSyvoza)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFirstArtColis)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEmplacement)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1CommandHolder1.Owner = Me
        Me.C1CommandHolder1.SmoothImages = False
        Me.C1CommandHolder1.VisualStyle = C1.Win.C1Command.VisualStyle.OfficeXP
        '
        'btSelect
        '
        Me.btSelect.Checked = True
        Me.btSelect.ImageIndex = 0
        Me.btSelect.Name = "btSelect"
        resources.ApplyResources(Me.btSelect, "btSelect")
        '
        'btLabel
        '
        Me.btLabel.ImageIndex = 1
        Me.btLabel.Name = "btLabel"
        resources.ApplyResources(Me.btLabel, "btLabel")
        '
        'btBarCode
        '
        Me.btBarCode.ImageIndex = 2
        Me.btBarCode.Name = "btBarCode"
        resources.ApplyResources(Me.btBarCode, "btBarCode")
        '
        'btImage
        '
        Me.btImage.Image = Global.Syvoza.Etiq.My.Resources.Resources.Image
        Me.btImage.Name = "btImage"
        resources.ApplyResources(Me.btImage, "btImage")
        '
        'btLine
        '
        Me.btLine.Name = "btLine"
        resources.ApplyResources(Me.btLine, "btLine")
        '
        'btProductMenu
        '
        resources.ApplyResources(Me.btProductMenu, "btProductMenu")
        Me.btProductMenu.CheckAutoToggle = True
        Me.btProductMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink4, Me.C1CommandLink14, Me.C1CommandLink15, Me.C1CommandLink16, Me.C1CommandLink5, Me.C1CommandLink17, Me.C1CommandLink7, Me.C1CommandLink8, Me.C1CommandLink9, Me.C1CommandLink10, Me.C1CommandLink3, Me.C1CommandLink1, Me.C1CommandLink11, Me.C1CommandLink23, Me.C1CommandLink19, Me.C1CommandLink52, Me.C1CommandLink12, Me.C1CommandLink13, Me.C1CommandLink2, Me.C1CommandLink41, Me.C1CommandLink42, Me.C1CommandLink43, Me.C1CommandLink44, Me.C1CommandLink45, Me.C1CommandLink18, Me.C1CommandLink20, Me.C1CommandLink21, Me.C1CommandLink49, Me.C1CommandLink50, Me.C1CommandLink22})
        Me.btProductMenu.DropDown = True
        Me.btProductMenu.HideNonRecentLinks = False
        Me.btProductMenu.ImageIndex = 3
        Me.btProductMenu.Name = "btProductMenu"
        Me.btProductMenu.ShowShortcut = False
        Me.btProductMenu.ShowTextAsToolTip = False
        Me.btProductMenu.ShowToolTips = True
        Me.btProductMenu.VisualStyleBase = C1.Win.C1Command.VisualStyle.OfficeXP
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdMag
        Me.cmdMag.Name = "cmdMag"
        resources.ApplyResources(Me.cmdMag, "cmdMag")
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.cmdInitialesMag
        Me.C1CommandLink14.SortOrder = 1
        Me.cmdInitialesMag.Name = "cmdInitialesMag"
        resources.ApplyResources(Me.cmdInitialesMag, "cmdInitialesMag")
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Command = Me.cmdIdArt
        Me.C1CommandLink15.Delimiter = True
        Me.C1CommandLink15.SortOrder = 2
        Me.cmdIdArt.Name = "cmdIdArt"
        resources.ApplyResources(Me.cmdIdArt, "cmdIdArt")
        '
        'C1CommandLink16
        '
        Me.C1CommandLink16.Command = Me.cmdEAN
        Me.C1CommandLink16.SortOrder = 3
        Me.cmdEAN.Name = "cmdEAN"
        resources.ApplyResources(Me.cmdEAN, "cmdEAN")
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdFourn
        Me.C1CommandLink5.Delimiter = True
        Me.C1CommandLink5.SortOrder = 4
        Me.cmdFourn.Name = "cmdFourn"
        resources.ApplyResources(Me.cmdFourn, "cmdFourn")
        '
        'C1CommandLink17
        '
        Me.C1CommandLink17.Command = Me.cmdCodeFourn
        Me.C1CommandLink17.SortOrder = 5
        Me.cmdCodeFourn.Name = "cmdCodeFourn"
        resources.ApplyResources(Me.cmdCodeFourn, "cmdCodeFourn")
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdModel
        Me.C1CommandLink7.SortOrder = 6
        Me.cmdModel.Name = "cmdModel"
        resources.ApplyResources(Me.cmdModel, "cmdModel")
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdCat
        Me.C1CommandLink8.SortOrder = 7
        Me.cmdCat.Name = "cmdCat"
        resources.ApplyResources(Me.cmdCat, "cmdCat")
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdSCat
        Me.C1CommandLink9.SortOrder = 8
        Me.cmdSCat.Name = "cmdSCat"
        resources.ApplyResources(Me.cmdSCat, "cmdSCat")
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdCoul
        Me.C1CommandLink10.SortOrder = 9
        Me.cmdCoul.Name = "cmdCoul"
        resources.ApplyResources(Me.cmdCoul, "cmdCoul")
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdCoulToto
        Me.C1CommandLink3.SortOrder = 10
        Me.cmdCoulToto.Name = "cmdCoulToto"
        resources.ApplyResources(Me.cmdCoulToto, "cmdCoulToto")
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdTaille
        Me.C1CommandLink1.SortOrder = 11
        Me.cmdTaille.Name = "cmdTaille"
        resources.ApplyResources(Me.cmdTaille, "cmdTaille")
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdLong
        Me.C1CommandLink11.SortOrder = 12
        Me.cmdLong.Name = "cmdLong"
        resources.ApplyResources(Me.cmdLong, "cmdLong")
        '
        'C1CommandLink23
        '
        Me.C1CommandLink23.Command = Me.cmdObs
        Me.C1CommandLink23.SortOrder = 13
        Me.cmdObs.Name = "cmdObs"
        resources.ApplyResources(Me.cmdObs, "cmdObs")
        '
        'C1CommandLink19
        '
        Me.C1CommandLink19.Command = Me.cmdCrit
        Me.C1CommandLink19.SortOrder = 14
        Me.cmdCrit.Name = "cmdCrit"
        resources.ApplyResources(Me.cmdCrit, "cmdCrit")
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.cmdPV
        Me.C1CommandLink12.Delimiter = True
        Me.C1CommandLink12.SortOrder = 16
        Me.cmdPV.Name = "cmdPV"
        resources.ApplyResources(Me.cmdPV, "cmdPV")
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdPVS
        Me.C1CommandLink13.SortOrder = 17
        Me.cmdPVS.Name = "cmdPVS"
        resources.ApplyResources(Me.cmdPVS, "cmdPVS")
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdPourcentRemise
        Me.C1CommandLink2.SortOrder = 18
        Me.cmdPourcentRemise.Name = "cmdPourcentRemise"
        resources.ApplyResources(Me.cmdPourcentRemise, "cmdPourcentRemise")
        '
        'C1CommandLink41
        '
        Me.C1CommandLink41.Command = Me.cmdPR1
        Me.C1CommandLink41.SortOrder = 19
        Me.cmdPR1.Name = "cmdPR1"
        resources.ApplyResources(Me.cmdPR1, "cmdPR1")
        '
        'C1CommandLink42
        '
        Me.C1CommandLink42.Command = Me.cmdPR2
        Me.C1CommandLink42.SortOrder = 20
        Me.cmdPR2.Name = "cmdPR2"
        resources.ApplyResources(Me.cmdPR2, "cmdPR2")
        '
        'C1CommandLink43
        '
        Me.C1CommandLink43.Command = Me.cmdPR3
        Me.C1CommandLink43.SortOrder = 21
        Me.cmdPR3.Name = "cmdPR3"
        resources.ApplyResources(Me.cmdPR3, "cmdPR3")
        '
        'C1CommandLink44
        '
        Me.C1CommandLink44.Command = Me.cmdPR4
        Me.C1CommandLink44.SortOrder = 22
        Me.cmdPR4.Name = "cmdPR4"
        resources.ApplyResources(Me.cmdPR4, "cmdPR4")
        '
        'C1CommandLink45
        '
        Me.C1CommandLink45.Command = Me.cmdPR5
        Me.C1CommandLink45.SortOrder = 23
        Me.cmdPR5.Name = "cmdPR5"
        resources.ApplyResources(Me.cmdPR5, "cmdPR5")
        '
        'C1CommandLink18
        '
        Me.C1CommandLink18.Command = Me.cmdPVMin
        Me.C1CommandLink18.Delimiter = True
        Me.C1CommandLink18.SortOrder = 24
        Me.cmdPVMin.Name = "cmdPVMin"
        resources.ApplyResources(Me.cmdPVMin, "cmdPVMin")
        '
        'C1CommandLink20
        '
        Me.C1CommandLink20.Command = Me.cmdPACode
        Me.C1CommandLink20.SortOrder = 25
        Me.cmdPACode.Name = "cmdPACode"
        resources.ApplyResources(Me.cmdPACode, "cmdPACode")
        '
        'C1CommandLink21
        '
        Me.C1CommandLink21.Command = Me.cmdTxMarque
        Me.C1CommandLink21.SortOrder = 26
        Me.cmdTxMarque.Name = "cmdTxMarque"
        resources.ApplyResources(Me.cmdTxMarque, "cmdTxMarque")
        '
        'C1CommandLink49
        '
        Me.C1CommandLink49.Command = Me.cmdPVUnit
        Me.C1CommandLink49.SortOrder = 27
        Me.cmdPVUnit.Name = "cmdPVUnit"
        resources.ApplyResources(Me.cmdPVUnit, "cmdPVUnit")
        '
        'C1CommandLink50
        '
        Me.C1CommandLink50.Command = Me.cmdUnite
        Me.C1CommandLink50.SortOrder = 28
        Me.cmdUnite.Name = "cmdUnite"
        resources.ApplyResources(Me.cmdUnite, "cmdUnite")
        '
        'C1CommandLink22
        '
        Me.C1CommandLink22.Command = Me.cmdPrintDate
        Me.C1CommandLink22.Delimiter = True
        Me.C1CommandLink22.SortOrder = 29
        Me.cmdPrintDate.Name = "cmdPrintDate"
        resources.ApplyResources(Me.cmdPrintDate, "cmdPrintDate")
        '
        'btFidelMenu
        '
        Me.btFidelMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink34, Me.C1CommandLink25, Me.C1CommandLink26, Me.C1CommandLink24, Me.C1CommandLink27, Me.C1CommandLink35, Me.C1CommandLink28, Me.C1CommandLink33, Me.C1CommandLink29, Me.C1CommandLink30, Me.C1CommandLink31, Me.C1CommandLink32, Me.C1CommandLink36, Me.C1CommandLink37})
        Me.btFidelMenu.HideNonRecentLinks = False
        Me.btFidelMenu.ImageIndex = 4
        Me.btFidelMenu.Name = "btFidelMenu"
        resources.ApplyResources(Me.btFidelMenu, "btFidelMenu")
        Me.btFidelMenu.ShowToolTips = True
        Me.btFidelMenu.VisualStyleBase = C1.Win.C1Command.VisualStyle.OfficeXP
        '
        'C1CommandLink34
        '
        Me.C1CommandLink34.Command = Me.cmdFidelNumber
        Me.cmdFidelNumber.Name = "cmdFidelNumber"
        resources.ApplyResources(Me.cmdFidelNumber, "cmdFidelNumber")
        '
        'C1CommandLink25
        '
        Me.C1CommandLink25.Command = Me.cmdFidelMag
        Me.C1CommandLink25.SortOrder = 1
        Me.cmdFidelMag.Name = "cmdFidelMag"
        resources.ApplyResources(Me.cmdFidelMag, "cmdFidelMag")
        '
        'C1CommandLink26
        '
        Me.C1CommandLink26.Command = Me.cmdFidelIntitule
        Me.C1CommandLink26.SortOrder = 2
        Me.cmdFidelIntitule.Name = "cmdFidelIntitule"
        resources.ApplyResources(Me.cmdFidelIntitule, "cmdFidelIntitule")
        '
        'C1CommandLink24
        '
        Me.C1CommandLink24.Command = Me.cmdFidelNom
        Me.C1CommandLink24.SortOrder = 3
        Me.cmdFidelNom.Name = "cmdFidelNom"
        resources.ApplyResources(Me.cmdFidelNom, "cmdFidelNom")
        '
        'C1CommandLink27
        '
        Me.C1CommandLink27.Command = Me.cmdFidelPrenom
        Me.C1CommandLink27.SortOrder = 4
        Me.cmdFidelPrenom.Name = "cmdFidelPrenom"
        resources.ApplyResources(Me.cmdFidelPrenom, "cmdFidelPrenom")
        '
        'C1CommandLink35
        '
        Me.C1CommandLink35.Command = Me.cmdFidelNomComplet
        Me.C1CommandLink35.SortOrder = 5
        Me.cmdFidelNomComplet.Name = "cmdFidelNomComplet"
        resources.ApplyResources(Me.cmdFidelNomComplet, "cmdFidelNomComplet")
        '
        'C1CommandLink28
        '
        Me.C1CommandLink28.Command = Me.cmdFidelAdr
        Me.C1CommandLink28.SortOrder = 6
        Me.cmdFidelAdr.Name = "cmdFidelAdr"
        resources.ApplyResources(Me.cmdFidelAdr, "cmdFidelAdr")
        '
        'C1CommandLink33
        '
        Me.C1CommandLink33.Command = Me.cmdFidelAdr2
        Me.C1CommandLink33.SortOrder = 7
        Me.cmdFidelAdr2.Name = "cmdFidelAdr2"
        resources.ApplyResources(Me.cmdFidelAdr2, "cmdFidelAdr2")
        '
        'C1CommandLink29
        '
        Me.C1CommandLink29.Command = Me.cmdFidelCP
        Me.C1CommandLink29.SortOrder = 8
        Me.cmdFidelCP.Name = "cmdFidelCP"
        resources.ApplyResources(Me.cmdFidelCP, "cmdFidelCP")
        '
        'C1CommandLink30
        '
        Me.C1CommandLink30.Command = Me.cmdFidelVille
        Me.C1CommandLink30.SortOrder = 9
        Me.cmdFidelVille.Name = "cmdFidelVille"
        resources.ApplyResources(Me.cmdFidelVille, "cmdFidelVille")
        '
        'C1CommandLink31
        '
        Me.C1CommandLink31.Command = Me.cmdFidelPays
        Me.C1CommandLink31.SortOrder = 10
        Me.cmdFidelPays.Name = "cmdFidelPays"
        resources.ApplyResources(Me.cmdFidelPays, "cmdFidelPays")
        '
        'C1CommandLink32
        '
        Me.C1CommandLink32.Command = Me.cmdFidelDateCrea
        Me.C1CommandLink32.SortOrder = 11
        Me.cmdFidelDateCrea.Name = "cmdFidelDateCrea"
        resources.ApplyResources(Me.cmdFidelDateCrea, "cmdFidelDateCrea")
        '
        'C1CommandLink36
        '
        Me.C1CommandLink36.Command = Me.cmdFidelNumInterne
        Me.C1CommandLink36.SortOrder = 12
        Me.cmdFidelNumInterne.Name = "cmdFidelNumInterne"
        resources.ApplyResources(Me.cmdFidelNumInterne, "cmdFidelNumInterne")
        '
        'C1CommandLink37
        '
        Me.C1CommandLink37.Command = Me.cmdFidelTxRemise
        Me.C1CommandLink37.SortOrder = 13
        Me.cmdFidelTxRemise.Name = "cmdFidelTxRemise"
        resources.ApplyResources(Me.cmdFidelTxRemise, "cmdFidelTxRemise")
        '
        'btColisMenu
        '
        Me.btColisMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink39, Me.C1CommandLink6, Me.C1CommandLink38, Me.C1CommandLink40, Me.C1CommandLink46, Me.C1CommandLink47, Me.C1CommandLink48, Me.C1CommandLink51})
        Me.btColisMenu.HideNonRecentLinks = False
        Me.btColisMenu.ImageIndex = 5
        Me.btColisMenu.Name = "btColisMenu"
        resources.ApplyResources(Me.btColisMenu, "btColisMenu")
        Me.btColisMenu.ShowToolTips = True
        Me.btColisMenu.VisualStyleBase = C1.Win.C1Command.VisualStyle.OfficeXP
        '
        'C1CommandLink39
        '
        Me.C1CommandLink39.Command = Me.cmdColisNom
        Me.cmdColisNom.Name = "cmdColisNom"
        resources.ApplyResources(Me.cmdColisNom, "cmdColisNom")
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdColisCodeSyvoza
        Me.C1CommandLink6.SortOrder = 1
        Me.cmdColisCodeSyvoza.Name = "cmdColisCodeSyvoza"
        resources.ApplyResources(Me.cmdColisCodeSyvoza, "cmdColisCodeSyvoza")
        '
        'C1CommandLink38
        '
        Me.C1CommandLink38.Command = Me.cmdColisEAN
        Me.C1CommandLink38.SortOrder = 2
        Me.cmdColisEAN.Name = "cmdColisEAN"
        resources.ApplyResources(Me.cmdColisEAN, "cmdColisEAN")
        '
        'C1CommandLink40
        '
        Me.C1CommandLink40.Command = Me.cmdColisPV
        Me.C1CommandLink40.SortOrder = 3
        Me.cmdColisPV.Name = "cmdColisPV"
        resources.ApplyResources(Me.cmdColisPV, "cmdColisPV")
        '
        'C1CommandLink46
        '
        Me.C1CommandLink46.Command = Me.cmdColisGrille
        Me.C1CommandLink46.SortOrder = 4
        Me.cmdColisGrille.Name = "cmdColisGrille"
        resources.ApplyResources(Me.cmdColisGrille, "cmdColisGrille")
        '
        'C1CommandLink47
        '
        Me.C1CommandLink47.Command = Me.cmdColisColisage
        Me.C1CommandLink47.SortOrder = 5
        Me.cmdColisColisage.Name = "cmdColisColisage"
        resources.ApplyResources(Me.cmdColisColisage, "cmdColisColisage")
        '
        'C1CommandLink48
        '
        Me.C1CommandLink48.Command = Me.cmdColisPRCode
        Me.C1CommandLink48.SortOrder = 6
        Me.cmdColisPRCode.Name = "cmdColisPRCode"
        resources.ApplyResources(Me.cmdColisPRCode, "cmdColisPRCode")
        '
        'C1CommandLink51
        '
        Me.C1CommandLink51.Command = Me.cmdFirstArtColis
        Me.C1CommandLink51.SortOrder = 7
        Me.cmdFirstArtColis.Name = "cmdFirstArtColis"
        resources.ApplyResources(Me.cmdFirstArtColis, "cmdFirstArtColis")
        '
        'cmdZoomPlus
        '
        Me.cmdZoomPlus.Name = "cmdZoomPlus"
        resources.ApplyResources(Me.cmdZoomPlus, "cmdZoomPlus")
        '
        'cmdZoomMoins
        '
        Me.cmdZoomMoins.Name = "cmdZoomMoins"
        resources.ApplyResources(Me.cmdZoomMoins, "cmdZoomMoins")
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "Colis.bmp")
        '
        'cmdSelection
        '
        Me.cmdSelection.Command = Me.btSelect
        Me.cmdSelection.DefaultItem = True
        resources.ApplyResources(Me.cmdSelection, "cmdSelection")
        '
        'cmdLabel
        '
        Me.cmdLabel.Command = Me.btLabel
        Me.cmdLabel.SortOrder = 1
        '
        'cmdBarCode
        '
        Me.cmdBarCode.Command = Me.btBarCode
        Me.cmdBarCode.Delimiter = True
        Me.cmdBarCode.SortOrder = 2
        '
        'cmdImage
        '
        Me.cmdImage.Command = Me.btImage
        Me.cmdImage.SortOrder = 3
        resources.ApplyResources(Me.cmdImage, "cmdImage")
        '
        'cmdLinkProductMenu
        '
        Me.cmdLinkProductMenu.Command = Me.btProductMenu
        Me.cmdLinkProductMenu.Delimiter = True
        Me.cmdLinkProductMenu.SortOrder = 4
        '
        'cmdLinkFidelMenu
        '
        Me.cmdLinkFidelMenu.Command = Me.btFidelMenu
        Me.cmdLinkFidelMenu.Delimiter = True
        Me.cmdLinkFidelMenu.SortOrder = 5
        '
        'cmdLinkColisMenu
        '
        Me.cmdLinkColisMenu.Command = Me.btColisMenu
        Me.cmdLinkColisMenu.Delimiter = True
        Me.cmdLinkColisMenu.SortOrder = 6
        resources.ApplyResources(Me.cmdLinkColisMenu, "cmdLinkColisMenu")
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.Color.Silver
        Me.pnlButtons.Controls.Add(Me.chkTestMaxSize)
        Me.pnlButtons.Controls.Add(Me.btCancel)
        Me.pnlButtons.Controls.Add(Me.btOK)
        resources.ApplyResources(Me.pnlButtons, "pnlButtons")
        Me.pnlButtons.Name = "pnlButtons"
        '
        'chkTestMaxSize
        '
        resources.ApplyResources(Me.chkTestMaxSize, "chkTestMaxSize")
        Me.chkTestMaxSize.Name = "chkTestMaxSize"
        '
        'btCancel
        '
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Name = "btCancel"
        '
        'btOK
        '
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.Name = "btOK"
        '
        'pnlProperties
        '
        Me.pnlProperties.BackColor = System.Drawing.Color.Silver
        Me.pnlProperties.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlProperties.Controls.Add(Me.lblPropertyTitle)
        resources.ApplyResources(Me.pnlProperties, "pnlProperties")
        Me.pnlProperties.Name = "pnlProperties"
        '
        'lblPropertyTitle
        '
        Me.lblPropertyTitle.BackColor = System.Drawing.Color.DimGray
        Me.lblPropertyTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPropertyTitle, "lblPropertyTitle")
        Me.lblPropertyTitle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPropertyTitle.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.lblPropertyTitle.Name = "lblPropertyTitle"
        '
        'UcEtiq1
        '
        resources.ApplyResources(Me.UcEtiq1, "UcEtiq1")
        Me.UcEtiq1.BackColor = System.Drawing.Color.Gainsboro
        Me.UcEtiq1.Name = "UcEtiq1"
        '
        'cmdEmplacement
        '
        Me.cmdEmplacement.Name = "cmdEmplacement"
        resources.ApplyResources(Me.cmdEmplacement, "cmdEmplacement")
        '
        'C1CommandLink52
        '
        Me.C1CommandLink52.Command = Me.cmdEmplacement
        Me.C1CommandLink52.SortOrder = 15
        resources.ApplyResources(Me.C1CommandLink52, "C1CommandLink52")
        '
        'frmBaseEditor
        '
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(181, Byte), Integer))
        Me.CancelButton = Me.btCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.UcEtiq1)
        Me.Controls.Add(Me.pnlProperties)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.pnlTool)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmBaseEditor"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Silver
        Me.pnlTool.ResumeLayout(False)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlProperties.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTool As System.Windows.Forms.Panel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel

    Friend WithEvents cmdFourn As C1.Win.C1Command.C1Command
    Friend WithEvents cmdMag As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSelection As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdLabel As C1.Win.C1Command.C1CommandLink
    Friend WithEvents btSelect As C1.Win.C1Command.C1Command
    Friend WithEvents btLabel As C1.Win.C1Command.C1Command
    Friend WithEvents btBarCode As C1.Win.C1Command.C1Command
    Friend WithEvents btImage As C1.Win.C1Command.C1Command
    Friend WithEvents btLine As C1.Win.C1Command.C1Command
    Friend WithEvents cmdTaille As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdBarCode As C1.Win.C1Command.C1CommandLink
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents lblPropertyTitle As System.Windows.Forms.Label
    Friend WithEvents pnlProperties As System.Windows.Forms.Panel
    Friend WithEvents cmdZoomPlus As C1.Win.C1Command.C1Command
    Friend WithEvents cmdZoomMoins As C1.Win.C1Command.C1Command
    Friend WithEvents cmdModel As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCat As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSCat As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCoul As C1.Win.C1Command.C1Command
    Friend WithEvents cmdLong As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPV As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPVS As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents UcEtiq1 As Syvoza.slEtiq.ucEtiq
    Friend WithEvents chkTestMaxSize As CheckBox
    Friend WithEvents cmdInitialesMag As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCodeFourn As C1.Win.C1Command.C1Command
    Friend WithEvents cmdIdArt As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPACode As C1.Win.C1Command.C1Command
    Friend WithEvents cmdTxMarque As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPrintDate As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCrit As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPVMin As C1.Win.C1Command.C1Command
    Friend WithEvents cmdEAN As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink14 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink15 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink16 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink17 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink18 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink19 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink20 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink21 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink22 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdObs As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink23 As C1.Win.C1Command.C1CommandLink
    Protected Friend WithEvents tbControls As C1.Win.C1Command.C1ToolBar
    Protected Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Protected Friend WithEvents btProductMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink24 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFidelNom As C1.Win.C1Command.C1Command
    Protected Friend WithEvents btFidelMenu As C1.Win.C1Command.C1CommandMenu
    Protected Friend WithEvents cmdLinkProductMenu As C1.Win.C1Command.C1CommandLink
    Protected Friend WithEvents cmdLinkFidelMenu As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFidelMag As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFidelIntitule As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFidelPrenom As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFidelAdr As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFidelCP As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFidelVille As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFidelPays As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFidelDateCrea As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink25 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink26 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink27 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink28 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink29 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink30 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink31 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink32 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFidelAdr2 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink33 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFidelNumber As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFidelNomComplet As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink35 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink36 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFidelNumInterne As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink37 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFidelTxRemise As C1.Win.C1Command.C1Command
    Friend WithEvents btColisMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink39 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdLinkColisMenu As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdColisNom As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink38 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdColisEAN As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink40 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdColisPV As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink41 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPR1 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink42 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPR2 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink43 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPR3 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink44 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPR4 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink45 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPR5 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink46 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdColisGrille As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink47 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdColisColisage As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink48 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdColisPRCode As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink49 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink50 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPVUnit As C1.Win.C1Command.C1Command
    Friend WithEvents cmdUnite As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImage As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink34 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPourcentRemise As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCoulToto As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdColisCodeSyvoza As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink51 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFirstArtColis As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink52 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdEmplacement As C1.Win.C1Command.C1Command
End Class
