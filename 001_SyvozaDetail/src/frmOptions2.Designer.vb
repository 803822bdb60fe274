<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions2
	Inherits Syvoza.slBase.frmBaseDlg

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing Then
				If Not (components Is Nothing) Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions2))
        Me.dtOptions = New System.Windows.Forms.TabControl()
        Me.tpApps = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.btBackColor = New System.Windows.Forms.Button()
        Me.lblBackColor = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblDesc = New System.Windows.Forms.Label()
        Me.btDelShortcut = New System.Windows.Forms.Button()
        Me.btAddShortcut = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbShortcuts = New System.Windows.Forms.ComboBox()
        Me.gbPrintOpt = New System.Windows.Forms.GroupBox()
        Me.chkPrintEtiqMyPoste = New System.Windows.Forms.CheckBox()
        Me.chkHidePrintFourn = New System.Windows.Forms.CheckBox()
        Me.chkUsePreformatedPaper = New System.Windows.Forms.CheckBox()
        Me.chkPrintPreview = New System.Windows.Forms.CheckBox()
        Me.btPrintColor = New System.Windows.Forms.Button()
        Me.btGridColor = New System.Windows.Forms.Button()
        Me.gbImages = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btBrowse = New System.Windows.Forms.Button()
        Me.tbImageDir = New System.Windows.Forms.TextBox()
        Me.tpExtended = New System.Windows.Forms.TabPage()
        Me.UcFormatInventaire1 = New Syvoza.slCommun.ucFormatInventaire()
        Me.gbRevente = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbDepot = New System.Windows.Forms.ComboBox()
        Me.chkSaisieDesPrixDeReventeLorsDeLaCreationDunArticle = New System.Windows.Forms.CheckBox()
        Me.lblMentionTaxeFacture = New System.Windows.Forms.Label()
        Me.tbMentionTaxeFacture = New System.Windows.Forms.TextBox()
        Me.chkShowEAN = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbFilterDoNotLoad = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.rbFilterLoadAll = New System.Windows.Forms.RadioButton()
        Me.cbCrit = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tpSync = New System.Windows.Forms.TabPage()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ChkUpdateImages = New System.Windows.Forms.CheckBox()
        Me.chkUpdateData = New System.Windows.Forms.CheckBox()
        Me.tpPoste = New System.Windows.Forms.TabPage()
        Me.cbPoste = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btMailOpt = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.fbImage = New System.Windows.Forms.FolderBrowserDialog()
        Me.dvPoste = New C1.Data.C1DataView()
        Me.DSPoste = New C1.Data.C1DataSet()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.chkAssistSaisieMod = New System.Windows.Forms.CheckBox()
        Me.dtOptions.SuspendLayout()
        Me.tpApps.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.gbPrintOpt.SuspendLayout()
        Me.gbImages.SuspendLayout()
        Me.tpExtended.SuspendLayout()
        Me.gbRevente.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tpSync.SuspendLayout()
        Me.tpPoste.SuspendLayout()
        CType(Me.dvPoste, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSPoste, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtOptions
        '
        Me.dtOptions.Controls.Add(Me.tpApps)
        Me.dtOptions.Controls.Add(Me.tpExtended)
        Me.dtOptions.Controls.Add(Me.tpSync)
        Me.dtOptions.Controls.Add(Me.tpPoste)
        resources.ApplyResources(Me.dtOptions, "dtOptions")
        Me.dtOptions.Name = "dtOptions"
        Me.dtOptions.SelectedIndex = 0
        '
        'tpApps
        '
        Me.tpApps.Controls.Add(Me.GroupBox7)
        Me.tpApps.Controls.Add(Me.GroupBox3)
        Me.tpApps.Controls.Add(Me.gbPrintOpt)
        Me.tpApps.Controls.Add(Me.gbImages)
        resources.ApplyResources(Me.tpApps, "tpApps")
        Me.tpApps.Name = "tpApps"
        Me.tpApps.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox7.Controls.Add(Me.btBackColor)
        Me.GroupBox7.Controls.Add(Me.lblBackColor)
        Me.GroupBox7.Controls.Add(Me.Label10)
        Me.GroupBox7.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        '
        'btBackColor
        '
        resources.ApplyResources(Me.btBackColor, "btBackColor")
        Me.btBackColor.Name = "btBackColor"
        Me.btBackColor.UseVisualStyleBackColor = True
        '
        'lblBackColor
        '
        resources.ApplyResources(Me.lblBackColor, "lblBackColor")
        Me.lblBackColor.Name = "lblBackColor"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.lblDesc)
        Me.GroupBox3.Controls.Add(Me.btDelShortcut)
        Me.GroupBox3.Controls.Add(Me.btAddShortcut)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.cbShortcuts)
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'lblDesc
        '
        Me.lblDesc.ForeColor = System.Drawing.Color.Brown
        resources.ApplyResources(Me.lblDesc, "lblDesc")
        Me.lblDesc.Name = "lblDesc"
        '
        'btDelShortcut
        '
        resources.ApplyResources(Me.btDelShortcut, "btDelShortcut")
        Me.btDelShortcut.Name = "btDelShortcut"
        '
        'btAddShortcut
        '
        resources.ApplyResources(Me.btAddShortcut, "btAddShortcut")
        Me.btAddShortcut.Name = "btAddShortcut"
        '
        'Label5
        '
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'cbShortcuts
        '
        Me.cbShortcuts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbShortcuts, "cbShortcuts")
        Me.cbShortcuts.Name = "cbShortcuts"
        '
        'gbPrintOpt
        '
        Me.gbPrintOpt.BackColor = System.Drawing.Color.Transparent
        Me.gbPrintOpt.Controls.Add(Me.chkPrintEtiqMyPoste)
        Me.gbPrintOpt.Controls.Add(Me.chkHidePrintFourn)
        Me.gbPrintOpt.Controls.Add(Me.chkUsePreformatedPaper)
        Me.gbPrintOpt.Controls.Add(Me.chkPrintPreview)
        Me.gbPrintOpt.Controls.Add(Me.btPrintColor)
        Me.gbPrintOpt.Controls.Add(Me.btGridColor)
        Me.gbPrintOpt.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbPrintOpt, "gbPrintOpt")
        Me.gbPrintOpt.Name = "gbPrintOpt"
        Me.gbPrintOpt.TabStop = False
        '
        'chkPrintEtiqMyPoste
        '
        Me.chkPrintEtiqMyPoste.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkPrintEtiqMyPoste, "chkPrintEtiqMyPoste")
        Me.chkPrintEtiqMyPoste.Name = "chkPrintEtiqMyPoste"
        Me.tTip.SetToolTip(Me.chkPrintEtiqMyPoste, resources.GetString("chkPrintEtiqMyPoste.ToolTip"))
        '
        'chkHidePrintFourn
        '
        Me.chkHidePrintFourn.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkHidePrintFourn, "chkHidePrintFourn")
        Me.chkHidePrintFourn.Name = "chkHidePrintFourn"
        Me.tTip.SetToolTip(Me.chkHidePrintFourn, resources.GetString("chkHidePrintFourn.ToolTip"))
        '
        'chkUsePreformatedPaper
        '
        Me.chkUsePreformatedPaper.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkUsePreformatedPaper, "chkUsePreformatedPaper")
        Me.chkUsePreformatedPaper.Name = "chkUsePreformatedPaper"
        Me.tTip.SetToolTip(Me.chkUsePreformatedPaper, resources.GetString("chkUsePreformatedPaper.ToolTip"))
        '
        'chkPrintPreview
        '
        Me.chkPrintPreview.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkPrintPreview, "chkPrintPreview")
        Me.chkPrintPreview.Name = "chkPrintPreview"
        Me.tTip.SetToolTip(Me.chkPrintPreview, resources.GetString("chkPrintPreview.ToolTip"))
        '
        'btPrintColor
        '
        resources.ApplyResources(Me.btPrintColor, "btPrintColor")
        Me.btPrintColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btPrintColor.Name = "btPrintColor"
        '
        'btGridColor
        '
        resources.ApplyResources(Me.btGridColor, "btGridColor")
        Me.btGridColor.Name = "btGridColor"
        '
        'gbImages
        '
        Me.gbImages.BackColor = System.Drawing.Color.Transparent
        Me.gbImages.Controls.Add(Me.Label7)
        Me.gbImages.Controls.Add(Me.btBrowse)
        Me.gbImages.Controls.Add(Me.tbImageDir)
        Me.gbImages.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbImages, "gbImages")
        Me.gbImages.Name = "gbImages"
        Me.gbImages.TabStop = False
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'btBrowse
        '
        resources.ApplyResources(Me.btBrowse, "btBrowse")
        Me.btBrowse.Name = "btBrowse"
        '
        'tbImageDir
        '
        resources.ApplyResources(Me.tbImageDir, "tbImageDir")
        Me.tbImageDir.Name = "tbImageDir"
        Me.tTip.SetToolTip(Me.tbImageDir, resources.GetString("tbImageDir.ToolTip"))
        '
        'tpExtended
        '
        Me.tpExtended.Controls.Add(Me.chkAssistSaisieMod)
        Me.tpExtended.Controls.Add(Me.UcFormatInventaire1)
        Me.tpExtended.Controls.Add(Me.gbRevente)
        Me.tpExtended.Controls.Add(Me.lblMentionTaxeFacture)
        Me.tpExtended.Controls.Add(Me.tbMentionTaxeFacture)
        Me.tpExtended.Controls.Add(Me.chkShowEAN)
        Me.tpExtended.Controls.Add(Me.GroupBox1)
        Me.tpExtended.Controls.Add(Me.cbCrit)
        Me.tpExtended.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.tpExtended, "tpExtended")
        Me.tpExtended.Name = "tpExtended"
        Me.tpExtended.UseVisualStyleBackColor = True
        '
        'UcFormatInventaire1
        '
        resources.ApplyResources(Me.UcFormatInventaire1, "UcFormatInventaire1")
        Me.UcFormatInventaire1.Name = "UcFormatInventaire1"
        '
        'gbRevente
        '
        Me.gbRevente.BackColor = System.Drawing.Color.Transparent
        Me.gbRevente.Controls.Add(Me.Label11)
        Me.gbRevente.Controls.Add(Me.cbDepot)
        Me.gbRevente.Controls.Add(Me.chkSaisieDesPrixDeReventeLorsDeLaCreationDunArticle)
        resources.ApplyResources(Me.gbRevente, "gbRevente")
        Me.gbRevente.Name = "gbRevente"
        Me.gbRevente.TabStop = False
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'cbDepot
        '
        Me.cbDepot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbDepot, "cbDepot")
        Me.cbDepot.Name = "cbDepot"
        '
        'chkSaisieDesPrixDeReventeLorsDeLaCreationDunArticle
        '
        resources.ApplyResources(Me.chkSaisieDesPrixDeReventeLorsDeLaCreationDunArticle, "chkSaisieDesPrixDeReventeLorsDeLaCreationDunArticle")
        Me.chkSaisieDesPrixDeReventeLorsDeLaCreationDunArticle.BackColor = System.Drawing.Color.Transparent
        Me.chkSaisieDesPrixDeReventeLorsDeLaCreationDunArticle.Name = "chkSaisieDesPrixDeReventeLorsDeLaCreationDunArticle"
        Me.tTip.SetToolTip(Me.chkSaisieDesPrixDeReventeLorsDeLaCreationDunArticle, resources.GetString("chkSaisieDesPrixDeReventeLorsDeLaCreationDunArticle.ToolTip"))
        Me.chkSaisieDesPrixDeReventeLorsDeLaCreationDunArticle.UseVisualStyleBackColor = False
        '
        'lblMentionTaxeFacture
        '
        resources.ApplyResources(Me.lblMentionTaxeFacture, "lblMentionTaxeFacture")
        Me.lblMentionTaxeFacture.BackColor = System.Drawing.Color.Transparent
        Me.lblMentionTaxeFacture.Name = "lblMentionTaxeFacture"
        '
        'tbMentionTaxeFacture
        '
        resources.ApplyResources(Me.tbMentionTaxeFacture, "tbMentionTaxeFacture")
        Me.tbMentionTaxeFacture.Name = "tbMentionTaxeFacture"
        '
        'chkShowEAN
        '
        resources.ApplyResources(Me.chkShowEAN, "chkShowEAN")
        Me.chkShowEAN.BackColor = System.Drawing.Color.Transparent
        Me.chkShowEAN.Name = "chkShowEAN"
        Me.tTip.SetToolTip(Me.chkShowEAN, resources.GetString("chkShowEAN.ToolTip"))
        Me.chkShowEAN.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.rbFilterDoNotLoad)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.rbFilterLoadAll)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'rbFilterDoNotLoad
        '
        resources.ApplyResources(Me.rbFilterDoNotLoad, "rbFilterDoNotLoad")
        Me.rbFilterDoNotLoad.Name = "rbFilterDoNotLoad"
        Me.rbFilterDoNotLoad.TabStop = True
        Me.rbFilterDoNotLoad.UseVisualStyleBackColor = True
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'rbFilterLoadAll
        '
        resources.ApplyResources(Me.rbFilterLoadAll, "rbFilterLoadAll")
        Me.rbFilterLoadAll.Name = "rbFilterLoadAll"
        Me.rbFilterLoadAll.TabStop = True
        Me.rbFilterLoadAll.UseVisualStyleBackColor = True
        '
        'cbCrit
        '
        Me.cbCrit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbCrit, "cbCrit")
        Me.cbCrit.Name = "cbCrit"
        Me.tTip.SetToolTip(Me.cbCrit, resources.GetString("cbCrit.ToolTip"))
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'tpSync
        '
        Me.tpSync.Controls.Add(Me.Label4)
        Me.tpSync.Controls.Add(Me.ChkUpdateImages)
        Me.tpSync.Controls.Add(Me.chkUpdateData)
        resources.ApplyResources(Me.tpSync, "tpSync")
        Me.tpSync.Name = "tpSync"
        Me.tpSync.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'ChkUpdateImages
        '
        Me.ChkUpdateImages.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.ChkUpdateImages, "ChkUpdateImages")
        Me.ChkUpdateImages.Name = "ChkUpdateImages"
        Me.ChkUpdateImages.UseVisualStyleBackColor = False
        '
        'chkUpdateData
        '
        Me.chkUpdateData.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.chkUpdateData, "chkUpdateData")
        Me.chkUpdateData.Name = "chkUpdateData"
        Me.chkUpdateData.UseVisualStyleBackColor = False
        '
        'tpPoste
        '
        Me.tpPoste.Controls.Add(Me.cbPoste)
        Me.tpPoste.Controls.Add(Me.Label6)
        Me.tpPoste.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.tpPoste, "tpPoste")
        Me.tpPoste.Name = "tpPoste"
        Me.tpPoste.UseVisualStyleBackColor = True
        '
        'cbPoste
        '
        Me.cbPoste.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbPoste, "cbPoste")
        Me.cbPoste.Name = "cbPoste"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btMailOpt
        '
        resources.ApplyResources(Me.btMailOpt, "btMailOpt")
        Me.btMailOpt.Name = "btMailOpt"
        Me.btMailOpt.UseVisualStyleBackColor = True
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
        'dvPoste
        '
        Me.dvPoste.DataSet = Me.DSPoste
        Me.dvPoste.TableName = ""
        Me.dvPoste.TableViewName = "Poste"
        '
        'DSPoste
        '
        Me.DSPoste.CaseSensitive = False
        Me.DSPoste.DataLibrary = "slDataLibrary"
        Me.DSPoste.DataLibraryUrl = ""
        Me.DSPoste.DataSetDef = "DSPoste"
        Me.DSPoste.FillOnRequest = False
        Me.DSPoste.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSPoste.Name = "DSPoste"
        Me.DSPoste.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSPoste.SchemaDef = Nothing
        '
        'chkAssistSaisieMod
        '
        resources.ApplyResources(Me.chkAssistSaisieMod, "chkAssistSaisieMod")
        Me.chkAssistSaisieMod.BackColor = System.Drawing.Color.Transparent
        Me.chkAssistSaisieMod.Name = "chkAssistSaisieMod"
        Me.tTip.SetToolTip(Me.chkAssistSaisieMod, resources.GetString("chkAssistSaisieMod.ToolTip"))
        Me.chkAssistSaisieMod.UseVisualStyleBackColor = False
        '
        'frmOptions2
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundColor = System.Drawing.Color.DarkGray
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.btMailOpt)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.dtOptions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmOptions2"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        Me.dtOptions.ResumeLayout(False)
        Me.tpApps.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.gbPrintOpt.ResumeLayout(False)
        Me.gbImages.ResumeLayout(False)
        Me.gbImages.PerformLayout()
        Me.tpExtended.ResumeLayout(False)
        Me.tpExtended.PerformLayout()
        Me.gbRevente.ResumeLayout(False)
        Me.gbRevente.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.tpSync.ResumeLayout(False)
        Me.tpPoste.ResumeLayout(False)
        CType(Me.dvPoste, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSPoste, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

	End Sub
	Friend WithEvents dtOptions As System.Windows.Forms.TabControl
	Friend WithEvents tpApps As System.Windows.Forms.TabPage
	Friend WithEvents tpExtended As System.Windows.Forms.TabPage
	Friend WithEvents tpSync As System.Windows.Forms.TabPage
	Friend WithEvents tpPoste As System.Windows.Forms.TabPage
	Friend WithEvents cbPoste As System.Windows.Forms.ComboBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
	Friend WithEvents btBackColor As System.Windows.Forms.Button
	Friend WithEvents lblBackColor As System.Windows.Forms.Label
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Friend WithEvents lblDesc As System.Windows.Forms.Label
	Friend WithEvents btDelShortcut As System.Windows.Forms.Button
	Friend WithEvents btAddShortcut As System.Windows.Forms.Button
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents cbShortcuts As System.Windows.Forms.ComboBox
	Friend WithEvents gbPrintOpt As System.Windows.Forms.GroupBox
	Friend WithEvents chkPrintEtiqMyPoste As System.Windows.Forms.CheckBox
	Friend WithEvents chkHidePrintFourn As System.Windows.Forms.CheckBox
	Friend WithEvents chkUsePreformatedPaper As System.Windows.Forms.CheckBox
	Friend WithEvents chkPrintPreview As System.Windows.Forms.CheckBox
    Friend WithEvents btPrintColor As System.Windows.Forms.Button
    Friend WithEvents btGridColor As System.Windows.Forms.Button
    Friend WithEvents gbImages As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btBrowse As System.Windows.Forms.Button
    Friend WithEvents tbImageDir As System.Windows.Forms.TextBox
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
	Friend WithEvents gbRevente As System.Windows.Forms.GroupBox
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents cbDepot As System.Windows.Forms.ComboBox
	Friend WithEvents chkSaisieDesPrixDeReventeLorsDeLaCreationDunArticle As System.Windows.Forms.CheckBox
    Friend WithEvents lblMentionTaxeFacture As System.Windows.Forms.Label
    Friend WithEvents tbMentionTaxeFacture As System.Windows.Forms.TextBox
    Friend WithEvents chkShowEAN As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbFilterDoNotLoad As System.Windows.Forms.RadioButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents rbFilterLoadAll As System.Windows.Forms.RadioButton
    Friend WithEvents cbCrit As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ChkUpdateImages As System.Windows.Forms.CheckBox
    Friend WithEvents chkUpdateData As System.Windows.Forms.CheckBox
    Friend WithEvents fbImage As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents dvPoste As C1.Data.C1DataView
    Friend WithEvents DSPoste As C1.Data.C1DataSet
	Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
	Friend WithEvents btMailOpt As System.Windows.Forms.Button
    Friend WithEvents UcFormatInventaire1 As Syvoza.slCommun.ucFormatInventaire
    Friend WithEvents chkAssistSaisieMod As CheckBox
End Class
