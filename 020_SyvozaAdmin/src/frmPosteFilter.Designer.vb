<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPosteFilter
    Inherits Syvoza.slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form. 
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPosteFilter))
        Me.lblTitle = New System.Windows.Forms.Label
        Me.fgResult = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.ctxMenuGrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopierToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CollerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.btCancel = New System.Windows.Forms.Button
        Me.btOK = New System.Windows.Forms.Button
        Me.DSPoste = New C1.Data.C1DataSet
        Me.dvPoste = New C1.Data.C1DataView
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ctxMenuGrid.SuspendLayout()
        CType(Me.DSPoste, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvPoste, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.Name = "lblTitle"
        '
        'fgResult
        '
        Me.fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgResult, "fgResult")
        Me.fgResult.ContextMenuStrip = Me.ctxMenuGrid
        Me.fgResult.Name = "fgResult"
        Me.fgResult.Rows.Count = 2
        Me.fgResult.Rows.DefaultSize = 17
        Me.fgResult.Rows.Fixed = 2
        Me.fgResult.StyleInfo = resources.GetString("fgResult.StyleInfo")
        '
        'ctxMenuGrid
        '
        Me.ctxMenuGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopierToolStripMenuItem, Me.CollerToolStripMenuItem})
        Me.ctxMenuGrid.Name = "contextMenuStrip"
        resources.ApplyResources(Me.ctxMenuGrid, "ctxMenuGrid")
        '
        'CopierToolStripMenuItem
        '
        Me.CopierToolStripMenuItem.Name = "CopierToolStripMenuItem"
        resources.ApplyResources(Me.CopierToolStripMenuItem, "CopierToolStripMenuItem")
        '
        'CollerToolStripMenuItem
        '
        Me.CollerToolStripMenuItem.Name = "CollerToolStripMenuItem"
        resources.ApplyResources(Me.CollerToolStripMenuItem, "CollerToolStripMenuItem")
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'DSPoste
        '
        Me.DSPoste.DataLibrary = "slDataLibrary"
        Me.DSPoste.DataLibraryUrl = ""
        Me.DSPoste.DataSetDef = "DSPoste"
        Me.DSPoste.FillOnRequest = False
        Me.DSPoste.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSPoste.Name = "DSPoste"
        Me.DSPoste.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSPoste.SchemaDef = Nothing
        '
        'dvPoste
        '
        Me.dvPoste.DataSet = Me.DSPoste
        Me.dvPoste.TableName = "Poste"
        Me.dvPoste.TableViewName = ""
        '
        'C1Sizer1
        '
        Me.C1Sizer1.Controls.Add(Me.lblTitle)
        Me.C1Sizer1.Controls.Add(Me.btCancel)
        Me.C1Sizer1.Controls.Add(Me.fgResult)
        Me.C1Sizer1.Controls.Add(Me.btOK)
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.GridDefinition = resources.GetString("C1Sizer1.GridDefinition")
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.SplitterWidth = 1
        Me.C1Sizer1.TabStop = False
        '
        'frmPosteFilter
        '
        Me.CancelButton = Me.btCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.C1Sizer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Name = "frmPosteFilter"
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ctxMenuGrid.ResumeLayout(False)
        CType(Me.DSPoste, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvPoste, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Protected Friend WithEvents lblTitle As System.Windows.Forms.Label
    Protected Friend WithEvents fgResult As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Protected Friend WithEvents DSPoste As C1.Data.C1DataSet
    Protected Friend WithEvents dvPoste As C1.Data.C1DataView
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents ctxMenuGrid As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopierToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CollerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
