Imports C1.Win.C1FlexGrid
Imports Syvoza.slBase
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slStVt

Partial Class frmStockComRecherche
    Inherits Syvoza.slBaseGrid.frmBaseRech

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requis par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'Zum Bearbeiten muss der Windows Form-Designer verwendet werden.  Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents UcProdFilter1 As Syvoza.slStVt.ucBaseProdFilter
    Friend WithEvents gbDisplay As System.Windows.Forms.GroupBox
    Friend WithEvents chkDispQteCom As System.Windows.Forms.CheckBox
    Friend WithEvents chkDispCoul As System.Windows.Forms.CheckBox
    Friend WithEvents chkDispBC As System.Windows.Forms.CheckBox
    friend WithEvents DSRechStockCom As C1.Data.C1DataSet
    friend WithEvents dvRechStockCom As C1.Data.C1DataView
    Friend WithEvents ucDateSel As Syvoza.slCommun.ucDateRange
    Friend WithEvents chkDispPA As System.Windows.Forms.CheckBox
    Friend WithEvents btPrintDetail As System.Windows.Forms.Button
    Friend WithEvents DSDetailLigneBon As C1.Data.C1DataSet
    Friend WithEvents chkWithRestIsZero As System.Windows.Forms.CheckBox
    Friend WithEvents btEditBC As System.Windows.Forms.Button
    Friend WithEvents dvRechStockComGC As C1.Data.C1DataView
    Friend WithEvents gbDateRecherche As System.Windows.Forms.GroupBox
    Friend WithEvents rbReglement As System.Windows.Forms.RadioButton
    Friend WithEvents rbLivraison As System.Windows.Forms.RadioButton
    Friend WithEvents rbCommande As System.Windows.Forms.RadioButton
    Friend WithEvents chkDisplayStockComFourn As System.Windows.Forms.CheckBox
    Friend WithEvents chkDispArticles As CheckBox
    Friend WithEvents dvLigneStockCom As C1.Data.C1DataView

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStockComRecherche))
        Me.UcProdFilter1 = New Syvoza.slStVt.ucBaseProdFilter()
        Me.ucDateSel = New Syvoza.slCommun.ucDateRange()
        Me.gbDisplay = New System.Windows.Forms.GroupBox()
        Me.chkDispArticles = New System.Windows.Forms.CheckBox()
        Me.chkDispPA = New System.Windows.Forms.CheckBox()
        Me.chkDispBC = New System.Windows.Forms.CheckBox()
        Me.chkDispCoul = New System.Windows.Forms.CheckBox()
        Me.chkDispQteCom = New System.Windows.Forms.CheckBox()
        Me.DSRechStockCom = New C1.Data.C1DataSet()
        Me.dvRechStockCom = New C1.Data.C1DataView()
        Me.btPrintDetail = New System.Windows.Forms.Button()
        Me.DSDetailLigneBon = New C1.Data.C1DataSet()
        Me.dvLigneStockCom = New C1.Data.C1DataView()
        Me.chkWithRestIsZero = New System.Windows.Forms.CheckBox()
        Me.btEditBC = New System.Windows.Forms.Button()
        Me.dvRechStockComGC = New C1.Data.C1DataView()
        Me.gbDateRecherche = New System.Windows.Forms.GroupBox()
        Me.rbReglement = New System.Windows.Forms.RadioButton()
        Me.rbLivraison = New System.Windows.Forms.RadioButton()
        Me.rbCommande = New System.Windows.Forms.RadioButton()
        Me.chkDisplayStockComFourn = New System.Windows.Forms.CheckBox()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbDisplay.SuspendLayout()
        CType(Me.DSRechStockCom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStockCom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSDetailLigneBon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvLigneStockCom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStockComGC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbDateRecherche.SuspendLayout()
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
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = Global.C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.chkDisplayStockComFourn)
        Me.szDialog.Controls.Add(Me.gbDateRecherche)
        Me.szDialog.Controls.Add(Me.btEditBC)
        Me.szDialog.Controls.Add(Me.chkWithRestIsZero)
        Me.szDialog.Controls.Add(Me.btPrintDetail)
        Me.szDialog.Controls.Add(Me.gbDisplay)
        Me.szDialog.Controls.Add(Me.ucDateSel)
        Me.szDialog.Controls.Add(Me.UcProdFilter1)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.UcProdFilter1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucDateSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbDisplay, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrintDetail, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkWithRestIsZero, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btEditBC, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbDateRecherche, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkDisplayStockComFourn, 0)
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
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 464)
        Me.C1StatusBar1.Size = New System.Drawing.Size(886, 23)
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
        'ucDateSel
        '
        resources.ApplyResources(Me.ucDateSel, "ucDateSel")
        Me.ucDateSel.Name = "ucDateSel"
        Me.ucDateSel.TitleBold = False
        Me.ucDateSel.TitleText = "&Période commande"
        '
        'gbDisplay
        '
        Me.gbDisplay.Controls.Add(Me.chkDispArticles)
        Me.gbDisplay.Controls.Add(Me.chkDispPA)
        Me.gbDisplay.Controls.Add(Me.chkDispBC)
        Me.gbDisplay.Controls.Add(Me.chkDispCoul)
        Me.gbDisplay.Controls.Add(Me.chkDispQteCom)
        Me.gbDisplay.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbDisplay, "gbDisplay")
        Me.gbDisplay.Name = "gbDisplay"
        Me.gbDisplay.TabStop = False
        '
        'chkDispArticles
        '
        resources.ApplyResources(Me.chkDispArticles, "chkDispArticles")
        Me.chkDispArticles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDispArticles.Name = "chkDispArticles"
        Me.tTip.SetToolTip(Me.chkDispArticles, resources.GetString("chkDispArticles.ToolTip"))
        '
        'chkDispPA
        '
        Me.chkDispPA.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkDispPA, "chkDispPA")
        Me.chkDispPA.Name = "chkDispPA"
        '
        'chkDispBC
        '
        Me.chkDispBC.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkDispBC, "chkDispBC")
        Me.chkDispBC.Name = "chkDispBC"
        Me.tTip.SetToolTip(Me.chkDispBC, resources.GetString("chkDispBC.ToolTip"))
        '
        'chkDispCoul
        '
        resources.ApplyResources(Me.chkDispCoul, "chkDispCoul")
        Me.chkDispCoul.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDispCoul.Name = "chkDispCoul"
        Me.tTip.SetToolTip(Me.chkDispCoul, resources.GetString("chkDispCoul.ToolTip"))
        '
        'chkDispQteCom
        '
        Me.chkDispQteCom.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkDispQteCom, "chkDispQteCom")
        Me.chkDispQteCom.Name = "chkDispQteCom"
        '
        'DSRechStockCom
        '
        Me.DSRechStockCom.BindingContextCtrl = Me
        Me.DSRechStockCom.DataLibrary = "slDataLibrary"
        Me.DSRechStockCom.DataLibraryUrl = ""
        Me.DSRechStockCom.DataSetDef = "DSRechStockCom"
        Me.DSRechStockCom.FillOnRequest = False
        Me.DSRechStockCom.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSRechStockCom.Name = "DSRechStockCom"
        Me.DSRechStockCom.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSRechStockCom.SchemaDef = Nothing
        '
        'dvRechStockCom
        '
        Me.dvRechStockCom.BindingContextCtrl = Me
        Me.dvRechStockCom.DataSet = Me.DSRechStockCom
        Me.dvRechStockCom.TableName = ""
        Me.dvRechStockCom.TableViewName = "RechStockCom"
        '
        'btPrintDetail
        '
        resources.ApplyResources(Me.btPrintDetail, "btPrintDetail")
        Me.btPrintDetail.Name = "btPrintDetail"
        '
        'DSDetailLigneBon
        '
        Me.DSDetailLigneBon.BindingContextCtrl = Me
        Me.DSDetailLigneBon.DataLibrary = "slDataLibrary"
        Me.DSDetailLigneBon.DataLibraryUrl = ""
        Me.DSDetailLigneBon.DataSetDef = "DSDetailLigneBon"
        Me.DSDetailLigneBon.FillOnRequest = False
        Me.DSDetailLigneBon.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSDetailLigneBon.Name = "DSDetailLigneBon"
        Me.DSDetailLigneBon.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSDetailLigneBon.SchemaDef = Nothing
        '
        'dvLigneStockCom
        '
        Me.dvLigneStockCom.BindingContextCtrl = Me
        Me.dvLigneStockCom.DataSet = Me.DSDetailLigneBon
        Me.dvLigneStockCom.TableName = ""
        Me.dvLigneStockCom.TableViewName = "ZoomLigneStockCom"
        '
        'chkWithRestIsZero
        '
        resources.ApplyResources(Me.chkWithRestIsZero, "chkWithRestIsZero")
        Me.chkWithRestIsZero.Name = "chkWithRestIsZero"
        Me.tTip.SetToolTip(Me.chkWithRestIsZero, resources.GetString("chkWithRestIsZero.ToolTip"))
        '
        'btEditBC
        '
        resources.ApplyResources(Me.btEditBC, "btEditBC")
        Me.btEditBC.Name = "btEditBC"
        '
        'dvRechStockComGC
        '
        Me.dvRechStockComGC.BindingContextCtrl = Me
        Me.dvRechStockComGC.DataSet = Me.DSRechStockCom
        Me.dvRechStockComGC.TableName = ""
        Me.dvRechStockComGC.TableViewName = "RechStockComGC"
        '
        'gbDateRecherche
        '
        Me.gbDateRecherche.Controls.Add(Me.rbReglement)
        Me.gbDateRecherche.Controls.Add(Me.rbLivraison)
        Me.gbDateRecherche.Controls.Add(Me.rbCommande)
        resources.ApplyResources(Me.gbDateRecherche, "gbDateRecherche")
        Me.gbDateRecherche.Name = "gbDateRecherche"
        Me.gbDateRecherche.TabStop = False
        '
        'rbReglement
        '
        resources.ApplyResources(Me.rbReglement, "rbReglement")
        Me.rbReglement.Name = "rbReglement"
        Me.rbReglement.UseVisualStyleBackColor = True
        '
        'rbLivraison
        '
        resources.ApplyResources(Me.rbLivraison, "rbLivraison")
        Me.rbLivraison.Name = "rbLivraison"
        Me.rbLivraison.UseVisualStyleBackColor = True
        '
        'rbCommande
        '
        resources.ApplyResources(Me.rbCommande, "rbCommande")
        Me.rbCommande.Checked = True
        Me.rbCommande.Name = "rbCommande"
        Me.rbCommande.TabStop = True
        Me.rbCommande.UseVisualStyleBackColor = True
        '
        'chkDisplayStockComFourn
        '
        resources.ApplyResources(Me.chkDisplayStockComFourn, "chkDisplayStockComFourn")
        Me.chkDisplayStockComFourn.Name = "chkDisplayStockComFourn"
        Me.tTip.SetToolTip(Me.chkDisplayStockComFourn, resources.GetString("chkDisplayStockComFourn.ToolTip"))
        '
        'frmStockComRecherche
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmStockComRecherche"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbDisplay.ResumeLayout(False)
        Me.gbDisplay.PerformLayout()
        CType(Me.DSRechStockCom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStockCom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSDetailLigneBon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvLigneStockCom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStockComGC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbDateRecherche.ResumeLayout(False)
        Me.gbDateRecherche.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
    End Class
