<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBonMairie
    Inherits slBaseGrid.frmBaseRech

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBonMairie))
		Me.ucDateSel = New slCommun.ucDateRange()
		Me.chkAllDates = New System.Windows.Forms.CheckBox()
		Me.chkDisplayClotures = New System.Windows.Forms.CheckBox()
		Me.btCreationFacture = New System.Windows.Forms.Button()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.cbMairie = New slCommun.cComboAutoComplete(Me.components)
		Me.btSelectFacturable = New System.Windows.Forms.Button()
		Me.rbPeriodeUtil = New System.Windows.Forms.RadioButton()
		Me.rbPeriodeSaisie = New System.Windows.Forms.RadioButton()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.gbResult.SuspendLayout()
		CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.szDialog.SuspendLayout()
		CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cbMairie, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'elemSel
		'
		Me.elemSel.Location = New System.Drawing.Point(15, 8)
		Me.elemSel.Size = New System.Drawing.Size(480, 19)
		'
		'lblNoResult
		'
		Me.lblNoResult.Location = New System.Drawing.Point(626, 84)
		Me.lblNoResult.Size = New System.Drawing.Size(88, 14)
		'
		'btSearch
		'
		Me.btSearch.Location = New System.Drawing.Point(629, 38)
		Me.btSearch.Size = New System.Drawing.Size(85, 43)
		'
		'gbResult
		'
		Me.gbResult.Location = New System.Drawing.Point(15, 109)
		Me.gbResult.Size = New System.Drawing.Size(699, 312)
		'
		'fgResult
		'
		Me.fgResult.Rows.Count = 3
		Me.fgResult.Rows.DefaultSize = 17
		Me.fgResult.Size = New System.Drawing.Size(695, 295)
		Me.fgResult.Tree.Column = 0
		Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
		'
		'szDialog
		'
		Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
		Me.szDialog.Controls.Add(Me.GroupBox1)
		Me.szDialog.Controls.Add(Me.btSelectFacturable)
		Me.szDialog.Controls.Add(Me.Label2)
		Me.szDialog.Controls.Add(Me.cbMairie)
		Me.szDialog.Controls.Add(Me.btCreationFacture)
		Me.szDialog.Controls.Add(Me.chkDisplayClotures)
		Me.szDialog.Controls.Add(Me.chkAllDates)
		Me.szDialog.Controls.Add(Me.ucDateSel)
		Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
		Me.szDialog.Size = New System.Drawing.Size(725, 460)
		Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
		Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
		Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
		Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
		Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
		Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
		Me.szDialog.Controls.SetChildIndex(Me.ucDateSel, 0)
		Me.szDialog.Controls.SetChildIndex(Me.chkAllDates, 0)
		Me.szDialog.Controls.SetChildIndex(Me.chkDisplayClotures, 0)
		Me.szDialog.Controls.SetChildIndex(Me.btCreationFacture, 0)
		Me.szDialog.Controls.SetChildIndex(Me.cbMairie, 0)
		Me.szDialog.Controls.SetChildIndex(Me.Label2, 0)
		Me.szDialog.Controls.SetChildIndex(Me.btSelectFacturable, 0)
		Me.szDialog.Controls.SetChildIndex(Me.GroupBox1, 0)
		'
		'btClose
		'
		Me.btClose.Location = New System.Drawing.Point(631, 425)
		Me.btClose.Size = New System.Drawing.Size(83, 29)
		'
		'btPrint
		'
		Me.btPrint.Location = New System.Drawing.Point(521, 425)
		Me.btPrint.Size = New System.Drawing.Size(98, 29)
		'
		'C1StatusBar1
		'
		Me.C1StatusBar1.Location = New System.Drawing.Point(0, 460)
		Me.C1StatusBar1.Size = New System.Drawing.Size(725, 23)
		'
		'ucDateSel
		'
		Me.ucDateSel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ucDateSel.IsReadOnly = False
		Me.ucDateSel.Location = New System.Drawing.Point(501, 38)
		Me.ucDateSel.Name = "ucDateSel"
		Me.ucDateSel.Size = New System.Drawing.Size(116, 60)
		Me.ucDateSel.TabIndex = 97
		Me.ucDateSel.TitleBold = False
		Me.ucDateSel.TitleText = "&Période:"
		'
		'chkAllDates
		'
		Me.chkAllDates.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.chkAllDates.Location = New System.Drawing.Point(501, 8)
		Me.chkAllDates.Name = "chkAllDates"
		Me.chkAllDates.Size = New System.Drawing.Size(105, 19)
		Me.chkAllDates.TabIndex = 98
		Me.chkAllDates.Text = "&Toutes périodes"
		'
		'chkDisplayClotures
		'
		Me.chkDisplayClotures.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.chkDisplayClotures.Location = New System.Drawing.Point(15, 63)
		Me.chkDisplayClotures.Name = "chkDisplayClotures"
		Me.chkDisplayClotures.Size = New System.Drawing.Size(157, 18)
		Me.chkDisplayClotures.TabIndex = 101
		Me.chkDisplayClotures.Text = "Afficher les bons cloturés"
		'
		'btCreationFacture
		'
		Me.btCreationFacture.Location = New System.Drawing.Point(203, 425)
		Me.btCreationFacture.Name = "btCreationFacture"
		Me.btCreationFacture.Size = New System.Drawing.Size(135, 29)
		Me.btCreationFacture.TabIndex = 102
		Me.btCreationFacture.Text = "Création des factures"
		Me.btCreationFacture.UseVisualStyleBackColor = True
		'
		'Label2
		'
		Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.Label2.Location = New System.Drawing.Point(12, 38)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(76, 16)
		Me.Label2.TabIndex = 103
		Me.Label2.Text = "Etablissement"
		'
		'cbMairie
		'
		Me.cbMairie.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
		Me.cbMairie.AutoCompletion = True
		Me.cbMairie.Caption = ""
		Me.cbMairie.CaptionVisible = False
		Me.cbMairie.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
		Me.cbMairie.ColumnHeaders = False
		Me.cbMairie.DeadAreaBackColor = System.Drawing.Color.Empty
		Me.cbMairie.EditorBackColor = System.Drawing.SystemColors.Window
		Me.cbMairie.EditorFont = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cbMairie.EditorForeColor = System.Drawing.SystemColors.WindowText
		Me.cbMairie.ExtendRightColumn = True
		Me.cbMairie.Images.Add(CType(resources.GetObject("cbMairie.Images"), System.Drawing.Image))
		Me.cbMairie.LimitToList = True
		Me.cbMairie.Location = New System.Drawing.Point(94, 34)
		Me.cbMairie.MatchEntryTimeout = CType(2000, Long)
		Me.cbMairie.MaxDropDownItems = CType(5, Short)
		Me.cbMairie.MaxLength = 32767
		Me.cbMairie.MouseCursor = System.Windows.Forms.Cursors.Default
		Me.cbMairie.Name = "cbMairie"
		Me.cbMairie.RowDivider.Style = C1.Win.C1List.LineStyleEnum.None
		Me.cbMairie.RowSubDividerColor = System.Drawing.Color.DarkGray
		Me.cbMairie.RowTracking = False
		Me.cbMairie.Size = New System.Drawing.Size(211, 23)
		Me.cbMairie.SuperBack = True
		Me.cbMairie.TabIndex = 104
		Me.cbMairie.PropBag = resources.GetString("cbMairie.PropBag")
		'
		'btSelectFacturable
		'
		Me.btSelectFacturable.Location = New System.Drawing.Point(17, 425)
		Me.btSelectFacturable.Name = "btSelectFacturable"
		Me.btSelectFacturable.Size = New System.Drawing.Size(180, 29)
		Me.btSelectFacturable.TabIndex = 105
		Me.btSelectFacturable.Text = "Sélectionner les bons facturables"
		Me.btSelectFacturable.UseVisualStyleBackColor = True
		'
		'rbPeriodeUtil
		'
		Me.rbPeriodeUtil.AutoSize = True
		Me.rbPeriodeUtil.Checked = True
		Me.rbPeriodeUtil.Location = New System.Drawing.Point(6, 20)
		Me.rbPeriodeUtil.Name = "rbPeriodeUtil"
		Me.rbPeriodeUtil.Size = New System.Drawing.Size(70, 17)
		Me.rbPeriodeUtil.TabIndex = 106
		Me.rbPeriodeUtil.TabStop = True
		Me.rbPeriodeUtil.Text = "Utilisation"
		Me.rbPeriodeUtil.UseVisualStyleBackColor = True
		'
		'rbPeriodeSaisie
		'
		Me.rbPeriodeSaisie.AutoSize = True
		Me.rbPeriodeSaisie.Location = New System.Drawing.Point(6, 44)
		Me.rbPeriodeSaisie.Name = "rbPeriodeSaisie"
		Me.rbPeriodeSaisie.Size = New System.Drawing.Size(53, 17)
		Me.rbPeriodeSaisie.TabIndex = 107
		Me.rbPeriodeSaisie.Text = "Saisie"
		Me.rbPeriodeSaisie.UseVisualStyleBackColor = True
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.rbPeriodeUtil)
		Me.GroupBox1.Controls.Add(Me.rbPeriodeSaisie)
		Me.GroupBox1.Location = New System.Drawing.Point(389, 34)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(106, 71)
		Me.GroupBox1.TabIndex = 108
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Type période"
		'
		'frmBonMairie
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(725, 483)
		Me.MinimumSize = New System.Drawing.Size(733, 512)
		Me.Name = "frmBonMairie"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Gestion des bons de mairie"
		Me.gbResult.ResumeLayout(False)
		CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
		Me.szDialog.ResumeLayout(False)
		Me.szDialog.PerformLayout()
		CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cbMairie, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Protected WithEvents ucDateSel As slCommun.ucDateRange
	Friend WithEvents chkDisplayClotures As System.Windows.Forms.CheckBox
	Friend WithEvents chkAllDates As System.Windows.Forms.CheckBox
	Friend WithEvents btCreationFacture As System.Windows.Forms.Button
	Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbMairie As slCommun.cComboAutoComplete
	Friend WithEvents btSelectFacturable As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents rbPeriodeUtil As System.Windows.Forms.RadioButton
	Friend WithEvents rbPeriodeSaisie As System.Windows.Forms.RadioButton
End Class
