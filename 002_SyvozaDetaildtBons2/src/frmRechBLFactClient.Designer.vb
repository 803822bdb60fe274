<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRechBLFactClient
    Inherits Syvoza.Detail.dtBons2.frmRechBLClient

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRechBLFactClient))
        Me.btFactAv = New System.Windows.Forms.Button()
        Me.DSFactBLClient = New C1.Data.C1DataSet()
        Me.dvListBLClient = New C1.Data.C1DataView()
        CType(Me.lblSolde, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSolde.SuspendLayout()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSFactBLClient, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvListBLClient, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkAvecFact
        '
        resources.ApplyResources(Me.chkAvecFact, "chkAvecFact")
        '
        'btMerge
        '
        resources.ApplyResources(Me.btMerge, "btMerge")
        '
        'lblLot
        '
        resources.ApplyResources(Me.lblLot, "lblLot")
        '
        'tbLot
        '
        resources.ApplyResources(Me.tbLot, "tbLot")
        '
        'ucDateSel
        '
        resources.ApplyResources(Me.ucDateSel, "ucDateSel")
        '
        'pnlSolde
        '
        resources.ApplyResources(Me.pnlSolde, "pnlSolde")
        '
        'chkGroup
        '
        resources.ApplyResources(Me.chkGroup, "chkGroup")
        '
        'tbObs
        '
        resources.ApplyResources(Me.tbObs, "tbObs")
        '
        'lblObs
        '
        resources.ApplyResources(Me.lblObs, "lblObs")
        '
        'btSelectionSplit
        '
        resources.ApplyResources(Me.btSelectionSplit, "btSelectionSplit")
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
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.B1FormBehaviour
        Me.szDialog.Controls.Add(Me.btFactAv)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.tbLot, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblLot, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSelectionSplit, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btMerge, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblObs, 0)
        Me.szDialog.Controls.SetChildIndex(Me.tbObs, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkGroup, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucDateSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkAvecFact, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btFactAv, 0)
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
        Me.C1StatusBar1.Size = New System.Drawing.Size(645, 23)
        '
        'btFactAv
        '
        resources.ApplyResources(Me.btFactAv, "btFactAv")
        Me.btFactAv.Name = "btFactAv"
        '
        'DSFactBLClient
        '
        Me.DSFactBLClient.DataLibrary = "slDataLibrary"
        Me.DSFactBLClient.DataLibraryUrl = ""
        Me.DSFactBLClient.DataSetDef = "DSFactBLClient"
        Me.DSFactBLClient.FillOnRequest = False
        Me.DSFactBLClient.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSFactBLClient.Name = "DSFactBLClient"
        Me.DSFactBLClient.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSFactBLClient.SchemaDef = Nothing
        '
        'dvListBLClient
        '
        Me.dvListBLClient.AllowAddNew = False
        Me.dvListBLClient.AllowDelete = False
        Me.dvListBLClient.DataSet = Me.DSFactBLClient
        Me.dvListBLClient.ReadOnly = True
        Me.dvListBLClient.TableName = ""
        Me.dvListBLClient.TableViewName = "ListBLClient"
        '
        'frmRechBLFactClient
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmRechBLFactClient"
        CType(Me.lblSolde, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSolde.ResumeLayout(False)
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSFactBLClient, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvListBLClient, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btFactAv As System.Windows.Forms.Button
    Friend WithEvents DSFactBLClient As C1.Data.C1DataSet
    Friend WithEvents dvListBLClient As C1.Data.C1DataView
End Class
