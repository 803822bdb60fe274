<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInventComp
    Inherits Syvoza.slBaseGrid.frmBaseRech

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInventComp))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbGroupement = New System.Windows.Forms.ComboBox()
        Me.chkFilterInvent = New System.Windows.Forms.CheckBox()
        Me.chkFilterEcart = New System.Windows.Forms.CheckBox()
        Me.DSInventComp = New C1.Data.C1DataSet()
        Me.dvInventRechArt = New C1.Data.C1DataView()
        Me.btUpdateStock = New System.Windows.Forms.Button()
        Me.UcProdFilter1 = New Syvoza.slStVt.ucBaseProdFilter()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSInventComp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvInventRechArt, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        resources.ApplyResources(Me.fgResult, "fgResult")
        Me.fgResult.StyleInfo = resources.GetString("fgResult.StyleInfo")
        Me.tTip.SetToolTip(Me.fgResult, resources.GetString("fgResult.ToolTip"))
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.CompleteLeaf
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.cbGroupement)
        Me.szDialog.Controls.Add(Me.Label1)
        Me.szDialog.Controls.Add(Me.btUpdateStock)
        Me.szDialog.Controls.Add(Me.UcProdFilter1)
        Me.szDialog.Controls.Add(Me.chkFilterEcart)
        Me.szDialog.Controls.Add(Me.chkFilterInvent)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkFilterInvent, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkFilterEcart, 0)
        Me.szDialog.Controls.SetChildIndex(Me.UcProdFilter1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btUpdateStock, 0)
        Me.szDialog.Controls.SetChildIndex(Me.Label1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.cbGroupement, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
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
        '
        'chkFilterInvent
        '
        resources.ApplyResources(Me.chkFilterInvent, "chkFilterInvent")
        Me.chkFilterInvent.Name = "chkFilterInvent"
        Me.chkFilterInvent.UseVisualStyleBackColor = True
        '
        'chkFilterEcart
        '
        resources.ApplyResources(Me.chkFilterEcart, "chkFilterEcart")
        Me.chkFilterEcart.Checked = True
        Me.chkFilterEcart.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFilterEcart.Name = "chkFilterEcart"
        Me.chkFilterEcart.UseVisualStyleBackColor = True
        '
        'DSInventComp
        '
        Me.DSInventComp.DataLibrary = "slDataLibrary"
        Me.DSInventComp.DataLibraryUrl = ""
        Me.DSInventComp.DataSetDef = "DSInventComp"
        Me.DSInventComp.FillOnRequest = False
        Me.DSInventComp.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSInventComp.Name = "DSInventComp"
        Me.DSInventComp.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSInventComp.SchemaDef = Nothing
        '
        'dvInventRechArt
        '
        Me.dvInventRechArt.AllowAddNew = False
        Me.dvInventRechArt.AllowDelete = False
        Me.dvInventRechArt.DataSet = Me.DSInventComp
        Me.dvInventRechArt.ReadOnly = True
        Me.dvInventRechArt.TableName = ""
        Me.dvInventRechArt.TableViewName = "InventRechArt"
        '
        'btUpdateStock
        '
        Me.btUpdateStock.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btUpdateStock, "btUpdateStock")
        Me.btUpdateStock.Name = "btUpdateStock"
        Me.btUpdateStock.UseVisualStyleBackColor = False
        '
        'UcProdFilter1
        '
        Me.UcProdFilter1.AllowBarCode = False
        Me.UcProdFilter1.AllowZeroBarCode = False
        Me.UcProdFilter1.idFourn = -1
        resources.ApplyResources(Me.UcProdFilter1, "UcProdFilter1")
        Me.UcProdFilter1.Name = "UcProdFilter1"
        '
        'frmInventComp
        '
        Me.AutoSearch = True
        Me.CancelButton = Me.btClose
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmInventComp"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSInventComp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvInventRechArt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbGroupement As System.Windows.Forms.ComboBox
    Friend WithEvents chkFilterEcart As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilterInvent As System.Windows.Forms.CheckBox
    Friend WithEvents DSInventComp As C1.Data.C1DataSet
    Friend WithEvents dvInventRechArt As C1.Data.C1DataView
    Friend WithEvents UcProdFilter1 As Syvoza.slStVt.ucBaseProdFilter
    Friend WithEvents btUpdateStock As System.Windows.Forms.Button
End Class
