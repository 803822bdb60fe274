<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInventStock
	Inherits slBaseGrid.frmBaseRech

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
	'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
	'Ne la modifiez pas à l'aide de l'éditeur de code.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInventStock))
        Me.UcProdFilter1 = New slStVt.ucBaseProdFilter
        Me.DSInventStock = New C1.Data.C1DataSet
        Me.dvInventRechStock = New C1.Data.C1DataView
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSInventStock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvInventRechStock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'elemSel
        '
        resources.ApplyResources(Me.elemSel, "elemSel")
        Me.elemSel.SingleSelection = True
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
        Me.fgResult.Cursor = System.Windows.Forms.Cursors.Default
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
        Me.szDialog.Controls.Add(Me.UcProdFilter1)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.UcProdFilter1, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'UcProdFilter1
        '
        Me.UcProdFilter1.AllowBarCode = False
        Me.UcProdFilter1.AllowZeroBarCode = False
        Me.UcProdFilter1.idFourn = -1
        resources.ApplyResources(Me.UcProdFilter1, "UcProdFilter1")
        Me.UcProdFilter1.Name = "UcProdFilter1"
        '
        'DSInventStock
        '
        Me.DSInventStock.DataLibrary = "slDataLibrary"
        Me.DSInventStock.DataLibraryUrl = ""
        Me.DSInventStock.DataSetDef = "DSInventStock"
        Me.DSInventStock.FillOnRequest = False
        Me.DSInventStock.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSInventStock.Name = "DSInventStock"
        Me.DSInventStock.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSInventStock.SchemaDef = Nothing
        '
        'dvInventRechStock
        '
        Me.dvInventRechStock.AllowAddNew = False
        Me.dvInventRechStock.AllowDelete = False
        Me.dvInventRechStock.DataSet = Me.DSInventStock
        Me.dvInventRechStock.ReadOnly = True
        Me.dvInventRechStock.TableName = ""
        Me.dvInventRechStock.TableViewName = "InventRechStock"
        '
        'frmInventStock
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmInventStock"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSInventStock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvInventRechStock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub
    Friend WithEvents UcProdFilter1 As slStVt.ucBaseProdFilter
	Friend WithEvents DSInventStock As C1.Data.C1DataSet
	Friend WithEvents dvInventRechStock As C1.Data.C1DataView
End Class
