Partial Class frmArticleRecherche
    Inherits slBaseGrid.frmBaseRech

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmArticleRecherche))
        Me.pnlExtFilter = New System.Windows.Forms.Panel()
        Me.lblExtFilter = New System.Windows.Forms.Label()
        Me.btExtFilter = New System.Windows.Forms.Button()
        Me.gbFilter2 = New System.Windows.Forms.GroupBox()
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.chkDisplayStockZero = New System.Windows.Forms.CheckBox()
        Me.tbQttValue = New C1.Win.C1Input.C1TextBox()
        Me.chkIntervalle = New System.Windows.Forms.CheckBox()
        Me.lblQtt = New System.Windows.Forms.Label()
        Me.cbFilterQtt = New System.Windows.Forms.ComboBox()
        Me.tbFirstCB = New C1.Win.C1Input.C1TextBox()
        Me.tbLastCB = New C1.Win.C1Input.C1TextBox()
        Me.UcProdFilter1 = New Syvoza.slStVt.ucBaseProdFilter()
        Me.btRevente = New System.Windows.Forms.Button()
        Me.btModifPrix = New System.Windows.Forms.Button()
        Me.cbCumul = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btPrintEtiq = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbGroupement = New System.Windows.Forms.ComboBox()
        Me.lblVisu = New System.Windows.Forms.Label()
        Me.cbVisualisation = New System.Windows.Forms.ComboBox()
        Me.DSStockArt = New C1.Data.C1DataSet()
        Me.dvArt = New C1.Data.C1DataView()
        Me.dvArtCoul = New C1.Data.C1DataView()
        Me.DSZoomStock = New C1.Data.C1DataSet()
        Me.dvZoomStock = New C1.Data.C1DataView()
        Me.dvRechStock = New C1.Data.C1DataView()
        Me.dvRechModEffacables = New C1.Data.C1DataView()
        Me.dvArtEffacables = New C1.Data.C1DataView()
        Me.dvArtCoulEffacables = New C1.Data.C1DataView()
        Me.dvArtEffaces = New C1.Data.C1DataView()
        Me.dvArtCoulEffaces = New C1.Data.C1DataView()
        Me.dvRechModEffaces = New C1.Data.C1DataView()
        Me.btPostFilter = New System.Windows.Forms.Button()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExtFilter.SuspendLayout()
        Me.gbFilter2.SuspendLayout()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.tbQttValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbFirstCB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbLastCB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSStockArt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvArt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvArtCoul, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSZoomStock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechModEffacables, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvArtEffacables, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvArtCoulEffacables, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvArtEffaces, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvArtCoulEffaces, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechModEffaces, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'elemSel
        '
        resources.ApplyResources(Me.elemSel, "elemSel")
        '
        'lblNoResult
        '
        resources.ApplyResources(Me.lblNoResult, "lblNoResult")
        '
        'btSearch
        '
        resources.ApplyResources(Me.btSearch, "btSearch")
        '
        'gbResult
        '
        resources.ApplyResources(Me.gbResult, "gbResult")
        '
        'fgResult
        '
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        resources.ApplyResources(Me.fgResult, "fgResult")
        Me.fgResult.StyleInfo = resources.GetString("fgResult.StyleInfo")
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.CompleteLeaf
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.btPostFilter)
        Me.szDialog.Controls.Add(Me.btRevente)
        Me.szDialog.Controls.Add(Me.btModifPrix)
        Me.szDialog.Controls.Add(Me.cbCumul)
        Me.szDialog.Controls.Add(Me.Label2)
        Me.szDialog.Controls.Add(Me.btPrintEtiq)
        Me.szDialog.Controls.Add(Me.Label1)
        Me.szDialog.Controls.Add(Me.cbGroupement)
        Me.szDialog.Controls.Add(Me.lblVisu)
        Me.szDialog.Controls.Add(Me.cbVisualisation)
        Me.szDialog.Controls.Add(Me.gbFilter2)
        Me.szDialog.Controls.Add(Me.UcProdFilter1)
        Me.szDialog.Controls.Add(Me.pnlExtFilter)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.pnlExtFilter, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.UcProdFilter1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbFilter2, 0)
        Me.szDialog.Controls.SetChildIndex(Me.cbVisualisation, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblVisu, 0)
        Me.szDialog.Controls.SetChildIndex(Me.cbGroupement, 0)
        Me.szDialog.Controls.SetChildIndex(Me.Label1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrintEtiq, 0)
        Me.szDialog.Controls.SetChildIndex(Me.Label2, 0)
        Me.szDialog.Controls.SetChildIndex(Me.cbCumul, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btModifPrix, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btRevente, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPostFilter, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 524)
        Me.C1StatusBar1.Size = New System.Drawing.Size(889, 23)
        '
        'pnlExtFilter
        '
        Me.pnlExtFilter.Controls.Add(Me.lblExtFilter)
        Me.pnlExtFilter.Controls.Add(Me.btExtFilter)
        resources.ApplyResources(Me.pnlExtFilter, "pnlExtFilter")
        Me.pnlExtFilter.Name = "pnlExtFilter"
        '
        'lblExtFilter
        '
        resources.ApplyResources(Me.lblExtFilter, "lblExtFilter")
        Me.lblExtFilter.Name = "lblExtFilter"
        '
        'btExtFilter
        '
        resources.ApplyResources(Me.btExtFilter, "btExtFilter")
        Me.btExtFilter.Name = "btExtFilter"
        Me.tTip.SetToolTip(Me.btExtFilter, resources.GetString("btExtFilter.ToolTip"))
        '
        'gbFilter2
        '
        Me.gbFilter2.Controls.Add(Me.C1Sizer1)
        Me.gbFilter2.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbFilter2, "gbFilter2")
        Me.gbFilter2.Name = "gbFilter2"
        Me.gbFilter2.TabStop = False
        '
        'C1Sizer1
        '
        Me.C1Sizer1.AllowDrop = True
        Me.C1Sizer1.Controls.Add(Me.chkDisplayStockZero)
        Me.C1Sizer1.Controls.Add(Me.tbQttValue)
        Me.C1Sizer1.Controls.Add(Me.chkIntervalle)
        Me.C1Sizer1.Controls.Add(Me.lblQtt)
        Me.C1Sizer1.Controls.Add(Me.cbFilterQtt)
        Me.C1Sizer1.Controls.Add(Me.tbFirstCB)
        Me.C1Sizer1.Controls.Add(Me.tbLastCB)
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.GridDefinition = resources.GetString("C1Sizer1.GridDefinition")
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.SplitterWidth = 1
        Me.C1Sizer1.TabStop = False
        '
        'chkDisplayStockZero
        '
        Me.chkDisplayStockZero.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkDisplayStockZero, "chkDisplayStockZero")
        Me.chkDisplayStockZero.Name = "chkDisplayStockZero"
        Me.tTip.SetToolTip(Me.chkDisplayStockZero, resources.GetString("chkDisplayStockZero.ToolTip"))
        '
        'tbQttValue
        '
        resources.ApplyResources(Me.tbQttValue, "tbQttValue")
        Me.tbQttValue.DataType = GetType(Integer)
        Me.tbQttValue.ErrorInfo.ErrorMessage = resources.GetString("tbQttValue.ErrorInfo.ErrorMessage")
        Me.tbQttValue.ErrorInfo.ErrorMessageCaption = resources.GetString("tbQttValue.ErrorInfo.ErrorMessageCaption")
        Me.tbQttValue.ErrorInfo.ValueOnError = resources.GetObject("tbQttValue.ErrorInfo.ValueOnError")
        Me.tbQttValue.Name = "tbQttValue"
        Me.tbQttValue.NumericInputKeys = C1.Win.C1Input.NumericInputKeyFlags.X
        '
        'chkIntervalle
        '
        Me.chkIntervalle.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkIntervalle, "chkIntervalle")
        Me.chkIntervalle.Name = "chkIntervalle"
        Me.tTip.SetToolTip(Me.chkIntervalle, resources.GetString("chkIntervalle.ToolTip"))
        '
        'lblQtt
        '
        Me.lblQtt.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblQtt, "lblQtt")
        Me.lblQtt.Name = "lblQtt"
        '
        'cbFilterQtt
        '
        Me.cbFilterQtt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbFilterQtt, "cbFilterQtt")
        Me.cbFilterQtt.Name = "cbFilterQtt"
        Me.tTip.SetToolTip(Me.cbFilterQtt, resources.GetString("cbFilterQtt.ToolTip"))
        '
        'tbFirstCB
        '
        resources.ApplyResources(Me.tbFirstCB, "tbFirstCB")
        Me.tbFirstCB.DataType = GetType(Long)
        Me.tbFirstCB.ErrorInfo.ErrorMessage = resources.GetString("tbFirstCB.ErrorInfo.ErrorMessage")
        Me.tbFirstCB.ErrorInfo.ErrorMessageCaption = resources.GetString("tbFirstCB.ErrorInfo.ErrorMessageCaption")
        Me.tbFirstCB.ErrorInfo.ValueOnError = resources.GetObject("tbFirstCB.ErrorInfo.ValueOnError")
        Me.tbFirstCB.Name = "tbFirstCB"
        Me.tbFirstCB.NumericInputKeys = C1.Win.C1Input.NumericInputKeyFlags.None
        Me.tTip.SetToolTip(Me.tbFirstCB, resources.GetString("tbFirstCB.ToolTip"))
        '
        'tbLastCB
        '
        resources.ApplyResources(Me.tbLastCB, "tbLastCB")
        Me.tbLastCB.DataType = GetType(Long)
        Me.tbLastCB.ErrorInfo.ErrorMessage = resources.GetString("tbLastCB.ErrorInfo.ErrorMessage")
        Me.tbLastCB.ErrorInfo.ErrorMessageCaption = resources.GetString("tbLastCB.ErrorInfo.ErrorMessageCaption")
        Me.tbLastCB.ErrorInfo.ValueOnError = resources.GetObject("tbLastCB.ErrorInfo.ValueOnError")
        Me.tbLastCB.Name = "tbLastCB"
        Me.tbLastCB.NumericInputKeys = C1.Win.C1Input.NumericInputKeyFlags.None
        Me.tTip.SetToolTip(Me.tbLastCB, resources.GetString("tbLastCB.ToolTip"))
        '
        'UcProdFilter1
        '
        Me.UcProdFilter1.AllowBarCode = False
        Me.UcProdFilter1.AllowZeroBarCode = False
        Me.UcProdFilter1.idCat = -1
        Me.UcProdFilter1.idCrit = -1
        Me.UcProdFilter1.idFourn = -1
        Me.UcProdFilter1.idMod = -1
        Me.UcProdFilter1.idSCat = -1
        resources.ApplyResources(Me.UcProdFilter1, "UcProdFilter1")
        Me.UcProdFilter1.Name = "UcProdFilter1"
        '
        'btRevente
        '
        resources.ApplyResources(Me.btRevente, "btRevente")
        Me.btRevente.Name = "btRevente"
        Me.tTip.SetToolTip(Me.btRevente, resources.GetString("btRevente.ToolTip"))
        '
        'btModifPrix
        '
        resources.ApplyResources(Me.btModifPrix, "btModifPrix")
        Me.btModifPrix.Name = "btModifPrix"
        Me.tTip.SetToolTip(Me.btModifPrix, resources.GetString("btModifPrix.ToolTip"))
        '
        'cbCumul
        '
        Me.cbCumul.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbCumul, "cbCumul")
        Me.cbCumul.Name = "cbCumul"
        Me.tTip.SetToolTip(Me.cbCumul, resources.GetString("cbCumul.ToolTip"))
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'btPrintEtiq
        '
        resources.ApplyResources(Me.btPrintEtiq, "btPrintEtiq")
        Me.btPrintEtiq.Name = "btPrintEtiq"
        Me.tTip.SetToolTip(Me.btPrintEtiq, resources.GetString("btPrintEtiq.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cbGroupement
        '
        Me.cbGroupement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbGroupement, "cbGroupement")
        Me.cbGroupement.Name = "cbGroupement"
        Me.tTip.SetToolTip(Me.cbGroupement, resources.GetString("cbGroupement.ToolTip"))
        '
        'lblVisu
        '
        resources.ApplyResources(Me.lblVisu, "lblVisu")
        Me.lblVisu.Name = "lblVisu"
        '
        'cbVisualisation
        '
        Me.cbVisualisation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbVisualisation, "cbVisualisation")
        Me.cbVisualisation.Name = "cbVisualisation"
        Me.tTip.SetToolTip(Me.cbVisualisation, resources.GetString("cbVisualisation.ToolTip"))
        '
        'DSStockArt
        '
        Me.DSStockArt.DataLibrary = "slDataLibrary"
        Me.DSStockArt.DataLibraryUrl = ""
        Me.DSStockArt.DataSetDef = "DSStockArt"
        Me.DSStockArt.FillOnRequest = False
        Me.DSStockArt.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSStockArt.Name = "DSStockArt"
        Me.DSStockArt.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSStockArt.SchemaDef = Nothing
        '
        'dvArt
        '
        Me.dvArt.AllowAddNew = False
        Me.dvArt.AllowDelete = False
        Me.dvArt.DataSet = Me.DSStockArt
        Me.dvArt.ReadOnly = True
        Me.dvArt.TableName = ""
        Me.dvArt.TableViewName = "RechArt"
        '
        'dvArtCoul
        '
        Me.dvArtCoul.AllowAddNew = False
        Me.dvArtCoul.AllowDelete = False
        Me.dvArtCoul.DataSet = Me.DSStockArt
        Me.dvArtCoul.ReadOnly = True
        Me.dvArtCoul.TableName = ""
        Me.dvArtCoul.TableViewName = "RechArtCoul"
        '
        'DSZoomStock
        '
        Me.DSZoomStock.DataLibrary = "slDataLibrary"
        Me.DSZoomStock.DataLibraryUrl = ""
        Me.DSZoomStock.DataSetDef = "DSZoomStock"
        Me.DSZoomStock.FillOnRequest = False
        Me.DSZoomStock.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSZoomStock.Name = "DSZoomStock"
        Me.DSZoomStock.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSZoomStock.SchemaDef = Nothing
        '
        'dvZoomStock
        '
        Me.dvZoomStock.AllowAddNew = False
        Me.dvZoomStock.AllowDelete = False
        Me.dvZoomStock.DataSet = Me.DSZoomStock
        Me.dvZoomStock.ReadOnly = True
        Me.dvZoomStock.Sort = "idMod, idArt, idMag"
        Me.dvZoomStock.TableName = ""
        Me.dvZoomStock.TableViewName = "ZoomStock"
        '
        'dvRechStock
        '
        Me.dvRechStock.AllowAddNew = False
        Me.dvRechStock.AllowDelete = False
        Me.dvRechStock.DataSet = Me.DSStockArt
        Me.dvRechStock.ReadOnly = True
        Me.dvRechStock.TableName = ""
        Me.dvRechStock.TableViewName = "RechStock"
        '
        'dvRechModEffacables
        '
        Me.dvRechModEffacables.AllowAddNew = False
        Me.dvRechModEffacables.AllowDelete = False
        Me.dvRechModEffacables.DataSet = Me.DSStockArt
        Me.dvRechModEffacables.ReadOnly = True
        Me.dvRechModEffacables.TableName = ""
        Me.dvRechModEffacables.TableViewName = "RechModEffacables"
        '
        'dvArtEffacables
        '
        Me.dvArtEffacables.AllowAddNew = False
        Me.dvArtEffacables.AllowDelete = False
        Me.dvArtEffacables.DataSet = Me.DSStockArt
        Me.dvArtEffacables.ReadOnly = True
        Me.dvArtEffacables.TableName = ""
        Me.dvArtEffacables.TableViewName = "RechArtEffacables"
        '
        'dvArtCoulEffacables
        '
        Me.dvArtCoulEffacables.AllowAddNew = False
        Me.dvArtCoulEffacables.AllowDelete = False
        Me.dvArtCoulEffacables.DataSet = Me.DSStockArt
        Me.dvArtCoulEffacables.ReadOnly = True
        Me.dvArtCoulEffacables.TableName = ""
        Me.dvArtCoulEffacables.TableViewName = "RechArtCoulEffacables"
        '
        'dvArtEffaces
        '
        Me.dvArtEffaces.AllowAddNew = False
        Me.dvArtEffaces.AllowDelete = False
        Me.dvArtEffaces.DataSet = Me.DSStockArt
        Me.dvArtEffaces.ReadOnly = True
        Me.dvArtEffaces.TableName = ""
        Me.dvArtEffaces.TableViewName = "RechArtEffaces"
        '
        'dvArtCoulEffaces
        '
        Me.dvArtCoulEffaces.AllowAddNew = False
        Me.dvArtCoulEffaces.AllowDelete = False
        Me.dvArtCoulEffaces.DataSet = Me.DSStockArt
        Me.dvArtCoulEffaces.ReadOnly = True
        Me.dvArtCoulEffaces.TableName = ""
        Me.dvArtCoulEffaces.TableViewName = "RechArtCoulEffaces"
        '
        'dvRechModEffaces
        '
        Me.dvRechModEffaces.AllowAddNew = False
        Me.dvRechModEffaces.AllowDelete = False
        Me.dvRechModEffaces.DataSet = Me.DSStockArt
        Me.dvRechModEffaces.ReadOnly = True
        Me.dvRechModEffaces.TableName = ""
        Me.dvRechModEffaces.TableViewName = "RechModEffaces"
        '
        'btPostFilter
        '
        resources.ApplyResources(Me.btPostFilter, "btPostFilter")
        Me.btPostFilter.Name = "btPostFilter"
        Me.tTip.SetToolTip(Me.btPostFilter, resources.GetString("btPostFilter.ToolTip"))
        '
        'frmArticleRecherche
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "frmArticleRecherche"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExtFilter.ResumeLayout(False)
        Me.gbFilter2.ResumeLayout(False)
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.tbQttValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbFirstCB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbLastCB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSStockArt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvArt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvArtCoul, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSZoomStock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechModEffacables, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvArtEffacables, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvArtCoulEffacables, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvArtEffaces, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvArtCoulEffaces, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechModEffaces, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents pnlExtFilter As System.Windows.Forms.Panel
    Friend WithEvents lblExtFilter As System.Windows.Forms.Label
    Friend WithEvents btExtFilter As System.Windows.Forms.Button
    Friend WithEvents gbFilter2 As System.Windows.Forms.GroupBox
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents chkDisplayStockZero As System.Windows.Forms.CheckBox
    Friend WithEvents tbQttValue As C1.Win.C1Input.C1TextBox
    Friend WithEvents chkIntervalle As System.Windows.Forms.CheckBox
    Friend WithEvents lblQtt As System.Windows.Forms.Label
    Friend WithEvents cbFilterQtt As System.Windows.Forms.ComboBox
End Class
