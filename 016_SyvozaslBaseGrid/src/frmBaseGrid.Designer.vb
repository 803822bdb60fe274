Partial Class frmBaseGrid
    Inherits Syvoza.slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If cp IsNot Nothing Then cp.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Protected Friend WithEvents gbResult As System.Windows.Forms.GroupBox
    Protected Friend WithEvents fgResult As C1.Win.C1FlexGrid.C1FlexGrid
    Protected Friend WithEvents szDialog As C1.Win.C1Sizer.C1Sizer
    Protected Friend WithEvents btClose As System.Windows.Forms.Button
    Protected Friend WithEvents btPrint As System.Windows.Forms.Button
    Protected Friend WithEvents C1StatusBar1 As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents stBarLabel As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents stBarSep1 As C1.Win.C1Ribbon.RibbonSeparator
    Protected Friend WithEvents stBarMenu As C1.Win.C1Ribbon.RibbonMenu
    Friend WithEvents cmd_Export As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_ExportExcel As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator4 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_SendMail As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_SendDetailMail As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents stBarSepMenuImage As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_ShowModImages As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents cmd_PrintModImage As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents stBarSepMenuCustom As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_Cust1 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_Cust2 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents stBarLabelSpacer As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents cmd_SavePdf As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_SavePdfDetail As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Protected WithEvents stBarMnuColSel As C1.Win.C1Ribbon.RibbonMenu
    Protected WithEvents cmd_keep_col_width As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_Cust3 As C1.Win.C1Ribbon.RibbonButton

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseGrid))
        Me.C1StatusBar1 = New C1.Win.C1Ribbon.C1StatusBar()
        Me.stBarLabelSpacer = New C1.Win.C1Ribbon.RibbonLabel()
        Me.stBarSep1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.stBarMnuColSel = New C1.Win.C1Ribbon.RibbonMenu()
        Me.stBarLabel = New C1.Win.C1Ribbon.RibbonLabel()
        Me.stBarMenu = New C1.Win.C1Ribbon.RibbonMenu()
        Me.cmd_Export = New C1.Win.C1Ribbon.RibbonButton()
        Me.cmd_ExportExcel = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator4 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.cmd_SendMail = New C1.Win.C1Ribbon.RibbonButton()
        Me.cmd_SendDetailMail = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.cmd_SavePdf = New C1.Win.C1Ribbon.RibbonButton()
        Me.cmd_SavePdfDetail = New C1.Win.C1Ribbon.RibbonButton()
        Me.stBarSepMenuImage = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.cmd_ShowModImages = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.cmd_PrintModImage = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.stBarSepMenuCustom = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.cmd_keep_col_width = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.cmd_Cust1 = New C1.Win.C1Ribbon.RibbonButton()
        Me.cmd_Cust2 = New C1.Win.C1Ribbon.RibbonButton()
        Me.cmd_Cust3 = New C1.Win.C1Ribbon.RibbonButton()
        Me.szDialog = New C1.Win.C1Sizer.C1Sizer()
        Me.gbResult = New System.Windows.Forms.GroupBox()
        Me.fgResult = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btPrint = New System.Windows.Forms.Button()
        Me.btClose = New System.Windows.Forms.Button()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.LeftPaneItems.Add(Me.stBarLabelSpacer)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.stBarSep1)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.stBarMnuColSel)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.stBarLabel)
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 372)
        Me.C1StatusBar1.Name = "C1StatusBar1"
        Me.C1StatusBar1.RightPaneItems.Add(Me.stBarMenu)
        resources.ApplyResources(Me.C1StatusBar1, "C1StatusBar1")
        Me.C1StatusBar1.Size = New System.Drawing.Size(664, 23)
        '
        'stBarLabelSpacer
        '
        Me.stBarLabelSpacer.Name = "stBarLabelSpacer"
        resources.ApplyResources(Me.stBarLabelSpacer, "stBarLabelSpacer")
        '
        'stBarSep1
        '
        Me.stBarSep1.Name = "stBarSep1"
        '
        'stBarMnuColSel
        '
        Me.stBarMnuColSel.Name = "stBarMnuColSel"
        Me.stBarMnuColSel.SmallImage = CType(resources.GetObject("stBarMnuColSel.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.stBarMnuColSel, "stBarMnuColSel")
        Me.stBarMnuColSel.Visible = False
        '
        'stBarLabel
        '
        Me.stBarLabel.Name = "stBarLabel"
        resources.ApplyResources(Me.stBarLabel, "stBarLabel")
        '
        'stBarMenu
        '
        Me.stBarMenu.Items.Add(Me.cmd_Export)
        Me.stBarMenu.Items.Add(Me.cmd_ExportExcel)
        Me.stBarMenu.Items.Add(Me.RibbonSeparator4)
        Me.stBarMenu.Items.Add(Me.cmd_SendMail)
        Me.stBarMenu.Items.Add(Me.cmd_SendDetailMail)
        Me.stBarMenu.Items.Add(Me.RibbonSeparator1)
        Me.stBarMenu.Items.Add(Me.cmd_SavePdf)
        Me.stBarMenu.Items.Add(Me.cmd_SavePdfDetail)
        Me.stBarMenu.Items.Add(Me.stBarSepMenuImage)
        Me.stBarMenu.Items.Add(Me.cmd_ShowModImages)
        Me.stBarMenu.Items.Add(Me.cmd_PrintModImage)
        Me.stBarMenu.Items.Add(Me.stBarSepMenuCustom)
        Me.stBarMenu.Items.Add(Me.cmd_keep_col_width)
        Me.stBarMenu.Items.Add(Me.RibbonSeparator2)
        Me.stBarMenu.Items.Add(Me.cmd_Cust1)
        Me.stBarMenu.Items.Add(Me.cmd_Cust2)
        Me.stBarMenu.Items.Add(Me.cmd_Cust3)
        Me.stBarMenu.Name = "stBarMenu"
        Me.stBarMenu.SmallImage = Global.Syvoza.slBaseGrid.My.Resources.Resources.Menu_16
        resources.ApplyResources(Me.stBarMenu, "stBarMenu")
        '
        'cmd_Export
        '
        Me.cmd_Export.Name = "cmd_Export"
        Me.cmd_Export.SmallImage = Global.Syvoza.slBaseGrid.My.Resources.Resources.filesave
        resources.ApplyResources(Me.cmd_Export, "cmd_Export")
        '
        'cmd_ExportExcel
        '
        Me.cmd_ExportExcel.Name = "cmd_ExportExcel"
        Me.cmd_ExportExcel.SmallImage = Global.Syvoza.slBaseGrid.My.Resources.Resources.Excel_16
        resources.ApplyResources(Me.cmd_ExportExcel, "cmd_ExportExcel")
        '
        'RibbonSeparator4
        '
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        '
        'cmd_SendMail
        '
        Me.cmd_SendMail.Name = "cmd_SendMail"
        Me.cmd_SendMail.SmallImage = Global.Syvoza.slBaseGrid.My.Resources.Resources.mail_16
        resources.ApplyResources(Me.cmd_SendMail, "cmd_SendMail")
        '
        'cmd_SendDetailMail
        '
        Me.cmd_SendDetailMail.Name = "cmd_SendDetailMail"
        Me.cmd_SendDetailMail.SmallImage = Global.Syvoza.slBaseGrid.My.Resources.Resources.mail_loupe_16
        resources.ApplyResources(Me.cmd_SendDetailMail, "cmd_SendDetailMail")
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'cmd_SavePdf
        '
        Me.cmd_SavePdf.Name = "cmd_SavePdf"
        Me.cmd_SavePdf.SmallImage = Global.Syvoza.slBaseGrid.My.Resources.Resources.pdf_16
        resources.ApplyResources(Me.cmd_SavePdf, "cmd_SavePdf")
        '
        'cmd_SavePdfDetail
        '
        Me.cmd_SavePdfDetail.Name = "cmd_SavePdfDetail"
        Me.cmd_SavePdfDetail.SmallImage = Global.Syvoza.slBaseGrid.My.Resources.Resources.pdf_Loupe_16
        resources.ApplyResources(Me.cmd_SavePdfDetail, "cmd_SavePdfDetail")
        '
        'stBarSepMenuImage
        '
        Me.stBarSepMenuImage.Name = "stBarSepMenuImage"
        '
        'cmd_ShowModImages
        '
        Me.cmd_ShowModImages.Name = "cmd_ShowModImages"
        Me.cmd_ShowModImages.SmallImage = Global.Syvoza.slBaseGrid.My.Resources.Resources.pict_16
        resources.ApplyResources(Me.cmd_ShowModImages, "cmd_ShowModImages")
        '
        'cmd_PrintModImage
        '
        Me.cmd_PrintModImage.Name = "cmd_PrintModImage"
        Me.cmd_PrintModImage.SmallImage = Global.Syvoza.slBaseGrid.My.Resources.Resources.PrintImages_16
        resources.ApplyResources(Me.cmd_PrintModImage, "cmd_PrintModImage")
        '
        'stBarSepMenuCustom
        '
        Me.stBarSepMenuCustom.Name = "stBarSepMenuCustom"
        '
        'cmd_keep_col_width
        '
        Me.cmd_keep_col_width.Name = "cmd_keep_col_width"
        Me.cmd_keep_col_width.SmallImage = CType(resources.GetObject("cmd_keep_col_width.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.cmd_keep_col_width, "cmd_keep_col_width")
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'cmd_Cust1
        '
        Me.cmd_Cust1.Name = "cmd_Cust1"
        resources.ApplyResources(Me.cmd_Cust1, "cmd_Cust1")
        '
        'cmd_Cust2
        '
        Me.cmd_Cust2.Name = "cmd_Cust2"
        resources.ApplyResources(Me.cmd_Cust2, "cmd_Cust2")
        '
        'cmd_Cust3
        '
        Me.cmd_Cust3.Name = "cmd_Cust3"
        resources.ApplyResources(Me.cmd_Cust3, "cmd_Cust3")
        '
        'szDialog
        '
        Me.szDialog.AllowDrop = True
        Me.szDialog.Controls.Add(Me.gbResult)
        Me.szDialog.Controls.Add(Me.btPrint)
        Me.szDialog.Controls.Add(Me.btClose)
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.GridDefinition = "100:False:False;" & Global.Microsoft.VisualBasic.ChrW(9) & "100:False:False;"
        Me.szDialog.Name = "szDialog"
        Me.szDialog.SplitterWidth = 1
        Me.szDialog.TabStop = False
        '
        'gbResult
        '
        Me.gbResult.Controls.Add(Me.fgResult)
        Me.gbResult.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbResult, "gbResult")
        Me.gbResult.Name = "gbResult"
        Me.gbResult.TabStop = False
        '
        'fgResult
        '
        Me.fgResult.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        resources.ApplyResources(Me.fgResult, "fgResult")
        Me.fgResult.ForeColor = System.Drawing.Color.Black
        Me.fgResult.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.fgResult.Name = "fgResult"
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        Me.fgResult.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgResult.StyleInfo = resources.GetString("fgResult.StyleInfo")
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        Me.fgResult.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Black
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        Me.btPrint.Name = "btPrint"
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btClose, "btClose")
        Me.btClose.Name = "btClose"
        '
        'frmBaseGrid
        '
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.WhiteSmoke
        Me.Controls.Add(Me.szDialog)
        Me.Controls.Add(Me.C1StatusBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.Name = "frmBaseGrid"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
