<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEtiqList
    Inherits Syvoza.slBaseGrid.frmBaseRech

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

    Friend WithEvents DSEtiqPrint As C1.Data.C1DataSet
    Friend WithEvents dvEtiqPrintList As C1.Data.C1DataView
    Friend WithEvents btAddArt As System.Windows.Forms.Button
    Friend WithEvents btPrintEtiq As System.Windows.Forms.Button
    Friend WithEvents btDelEtiq As System.Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEtiqList))
        Me.DSEtiqPrint = New C1.Data.C1DataSet
        Me.dvEtiqPrintList = New C1.Data.C1DataView
        Me.btAddArt = New System.Windows.Forms.Button
        Me.btDelEtiq = New System.Windows.Forms.Button
        Me.btPrintEtiq = New System.Windows.Forms.Button
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSEtiqPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvEtiqPrintList, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.szDialog.Controls.Add(Me.btPrintEtiq)
        Me.szDialog.Controls.Add(Me.btDelEtiq)
        Me.szDialog.Controls.Add(Me.btAddArt)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btAddArt, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btDelEtiq, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrintEtiq, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'DSEtiqPrint
        '
        Me.DSEtiqPrint.BindingContextCtrl = Me
        Me.DSEtiqPrint.DataLibrary = "slDataLibrary"
        Me.DSEtiqPrint.DataLibraryUrl = ""
        Me.DSEtiqPrint.DataSetDef = "DSEtiqPrint"
        Me.DSEtiqPrint.FillOnRequest = False
        Me.DSEtiqPrint.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSEtiqPrint.Name = "DSEtiqPrint"
        Me.DSEtiqPrint.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSEtiqPrint.SchemaDef = Nothing
        '
        'dvEtiqPrintList
        '
        Me.dvEtiqPrintList.BindingContextCtrl = Me
        Me.dvEtiqPrintList.DataSet = Me.DSEtiqPrint
        Me.dvEtiqPrintList.TableName = ""
        Me.dvEtiqPrintList.TableViewName = "EtiqPrintList"
        '
        'btAddArt
        '
        resources.ApplyResources(Me.btAddArt, "btAddArt")
        Me.btAddArt.Name = "btAddArt"
        Me.tTip.SetToolTip(Me.btAddArt, resources.GetString("btAddArt.ToolTip"))
        '
        'btDelEtiq
        '
        resources.ApplyResources(Me.btDelEtiq, "btDelEtiq")
        Me.btDelEtiq.Name = "btDelEtiq"
        '
        'btPrintEtiq
        '
        resources.ApplyResources(Me.btPrintEtiq, "btPrintEtiq")
        Me.btPrintEtiq.Name = "btPrintEtiq"
        Me.tTip.SetToolTip(Me.btPrintEtiq, resources.GetString("btPrintEtiq.ToolTip"))
        '
        'frmEtiqList
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmEtiqList"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSEtiqPrint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvEtiqPrintList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
