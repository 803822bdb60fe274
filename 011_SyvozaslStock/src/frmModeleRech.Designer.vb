'-----------------------------------------------------------------------------------------------------------------------------------
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmModeleRech
    Inherits slBaseGrid.frmBaseRech

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmModeleRech))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbModel = New System.Windows.Forms.TextBox()
        Me.chkDisplayStockZero = New System.Windows.Forms.CheckBox()
        Me.DSStockArt = New C1.Data.C1DataSet()
        Me.dvRechStock = New C1.Data.C1DataView()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSStockArt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStock, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.chkDisplayStockZero)
        Me.szDialog.Controls.Add(Me.tbModel)
        Me.szDialog.Controls.Add(Me.Label1)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.Label1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.tbModel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkDisplayStockZero, 0)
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
        'tbModel
        '
        resources.ApplyResources(Me.tbModel, "tbModel")
        Me.tbModel.Name = "tbModel"
        '
        'chkDisplayStockZero
        '
        Me.chkDisplayStockZero.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkDisplayStockZero, "chkDisplayStockZero")
        Me.chkDisplayStockZero.Name = "chkDisplayStockZero"
        Me.tTip.SetToolTip(Me.chkDisplayStockZero, resources.GetString("chkDisplayStockZero.ToolTip"))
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
        'dvRechStock
        '
        Me.dvRechStock.AllowAddNew = False
        Me.dvRechStock.AllowDelete = False
        Me.dvRechStock.DataSet = Me.DSStockArt
        Me.dvRechStock.ReadOnly = True
        Me.dvRechStock.TableName = ""
        Me.dvRechStock.TableViewName = "RechStock"
        '
        'frmModeleRech
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmModeleRech"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSStockArt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents tbModel As TextBox
    Friend WithEvents chkDisplayStockZero As CheckBox
    Friend WithEvents DSStockArt As C1.Data.C1DataSet
    Friend WithEvents dvRechStock As C1.Data.C1DataView
End Class
'-----------------------------------------------------------------------------------------------------------------------------------
