Partial Class ucCTL
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If Not (cp Is Nothing) Then
                cp.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Protected Friend WithEvents fgDetail As C1.Win.C1FlexGrid.C1FlexGrid
    Protected Friend WithEvents lbList As System.Windows.Forms.ListBox
    Protected Friend WithEvents lblList As System.Windows.Forms.Label
    Protected Friend WithEvents dvLong As C1.Data.C1DataView
    Protected Friend WithEvents DSModCTL As C1.Data.C1DataSet
    Protected Friend WithEvents dvCoul As C1.Data.C1DataView
    Protected Friend WithEvents dvTail As C1.Data.C1DataView
    Protected Friend WithEvents gbGros As System.Windows.Forms.GroupBox
    Protected Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents pbExpand As System.Windows.Forms.PictureBox
    Protected Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Protected Friend WithEvents pbLigneType As System.Windows.Forms.PictureBox
    Protected Friend WithEvents ctxMenuLigneType As System.Windows.Forms.ContextMenuStrip
    Protected Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Protected Friend WithEvents NouvelleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Protected Friend WithEvents EffacerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Protected Friend WithEvents CopierToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents CollerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MultiplierToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pbShorten As System.Windows.Forms.PictureBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucCTL))
        Me.dvLong = New C1.Data.C1DataView()
        Me.DSModCTL = New C1.Data.C1DataSet()
        Me.dvCoul = New C1.Data.C1DataView()
        Me.dvTail = New C1.Data.C1DataView()
        Me.gbGros = New System.Windows.Forms.GroupBox()
        Me.pbLigneType = New System.Windows.Forms.PictureBox()
        Me.pbShorten = New System.Windows.Forms.PictureBox()
        Me.pbExpand = New System.Windows.Forms.PictureBox()
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.lbList = New System.Windows.Forms.ListBox()
        Me.fgDetail = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblList = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ctxMenuLigneType = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.NouvelleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.EffacerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopierToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CollerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MultiplierToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.dvLong, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSModCTL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvCoul, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvTail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbGros.SuspendLayout()
        CType(Me.pbLigneType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbShorten, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbExpand, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.fgDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ctxMenuLigneType.SuspendLayout()
        Me.SuspendLayout()
        '
        'dvLong
        '
        Me.dvLong.AllowAddNew = False
        Me.dvLong.AllowDelete = False
        Me.dvLong.BindingContextCtrl = Me
        Me.dvLong.DataSet = Me.DSModCTL
        Me.dvLong.ReadOnly = True
        Me.dvLong.Sort = "rang"
        Me.dvLong.TableName = ""
        Me.dvLong.TableViewName = "CTModLong"
        '
        'DSModCTL
        '
        Me.DSModCTL.BindingContextCtrl = Me
        Me.DSModCTL.CaseSensitive = False
        Me.DSModCTL.DataLibrary = "slDataLibrary"
        Me.DSModCTL.DataLibraryUrl = ""
        Me.DSModCTL.DataSetDef = "DSModCTL"
        Me.DSModCTL.EnforceConstraints = False
        Me.DSModCTL.FillOnRequest = False
        Me.DSModCTL.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSModCTL.Name = "DSModCTL"
        Me.DSModCTL.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSModCTL.SchemaDef = Nothing
        '
        'dvCoul
        '
        Me.dvCoul.AllowAddNew = False
        Me.dvCoul.BindingContextCtrl = Me
        Me.dvCoul.DataSet = Me.DSModCTL
        Me.dvCoul.Sort = "nomCoul"
        Me.dvCoul.TableName = ""
        Me.dvCoul.TableViewName = "CTModCoul"
        '
        'dvTail
        '
        Me.dvTail.AllowAddNew = False
        Me.dvTail.AllowDelete = False
        Me.dvTail.BindingContextCtrl = Me
        Me.dvTail.DataSet = Me.DSModCTL
        Me.dvTail.ReadOnly = True
        Me.dvTail.Sort = "rang"
        Me.dvTail.TableName = ""
        Me.dvTail.TableViewName = "CTModTail"
        '
        'gbGros
        '
        Me.gbGros.Controls.Add(Me.pbLigneType)
        Me.gbGros.Controls.Add(Me.pbShorten)
        Me.gbGros.Controls.Add(Me.pbExpand)
        Me.gbGros.Controls.Add(Me.C1Sizer1)
        resources.ApplyResources(Me.gbGros, "gbGros")
        Me.gbGros.Name = "gbGros"
        Me.gbGros.TabStop = False
        '
        'pbLigneType
        '
        resources.ApplyResources(Me.pbLigneType, "pbLigneType")
        Me.pbLigneType.Image = My.Resources.LigneType_16
        Me.pbLigneType.Name = "pbLigneType"
        Me.pbLigneType.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbLigneType, resources.GetString("pbLigneType.ToolTip"))
        '
        'pbShorten
        '
        resources.ApplyResources(Me.pbShorten, "pbShorten")
        Me.pbShorten.Name = "pbShorten"
        Me.pbShorten.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbShorten, resources.GetString("pbShorten.ToolTip"))
        '
        'pbExpand
        '
        resources.ApplyResources(Me.pbExpand, "pbExpand")
        Me.pbExpand.Name = "pbExpand"
        Me.pbExpand.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbExpand, resources.GetString("pbExpand.ToolTip"))
        '
        'C1Sizer1
        '
        Me.C1Sizer1.AllowDrop = True
        Me.C1Sizer1.Controls.Add(Me.lbList)
        Me.C1Sizer1.Controls.Add(Me.fgDetail)
        Me.C1Sizer1.Controls.Add(Me.lblList)
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.GridDefinition = "6.31970260223048:False:False;73.9776951672862:False:False;15.9851301115242:False:False;" & vbTab & "17.056856187291:False:True;81.9397993311037:False:False;"
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.TabStop = False
        '
        'lbList
        '
        resources.ApplyResources(Me.lbList, "lbList")
        Me.lbList.Name = "lbList"
        '
        'fgDetail
        '
        Me.fgDetail.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgDetail.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.fgDetail.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgDetail, "fgDetail")
        Me.fgDetail.Cursor = System.Windows.Forms.Cursors.Default
        Me.fgDetail.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.fgDetail.Name = "fgDetail"
        Me.fgDetail.Rows.Count = 10
        Me.fgDetail.Rows.DefaultSize = 18
        Me.fgDetail.Rows.Fixed = 2
        Me.fgDetail.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.fgDetail.StyleInfo = resources.GetString("fgDetail.StyleInfo")
        Me.fgDetail.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'lblList
        '
        resources.ApplyResources(Me.lblList, "lblList")
        Me.lblList.Name = "lblList"
        '
        'ctxMenuLigneType
        '
        Me.ctxMenuLigneType.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.NouvelleToolStripMenuItem, Me.ToolStripSeparator1, Me.EffacerToolStripMenuItem, Me.ToolStripSeparator3, Me.CopierToolStripMenuItem, Me.CollerToolStripMenuItem, Me.ToolStripSeparator4, Me.MultiplierToolStripMenuItem})
        Me.ctxMenuLigneType.Name = "ctxMenuLigneType"
        resources.ApplyResources(Me.ctxMenuLigneType, "ctxMenuLigneType")
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'NouvelleToolStripMenuItem
        '
        Me.NouvelleToolStripMenuItem.Image = My.Resources.LigneType_Add_16
        Me.NouvelleToolStripMenuItem.Name = "NouvelleToolStripMenuItem"
        resources.ApplyResources(Me.NouvelleToolStripMenuItem, "NouvelleToolStripMenuItem")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'EffacerToolStripMenuItem
        '
        Me.EffacerToolStripMenuItem.Image = My.Resources.LigneType_Delete_16
        Me.EffacerToolStripMenuItem.Name = "EffacerToolStripMenuItem"
        resources.ApplyResources(Me.EffacerToolStripMenuItem, "EffacerToolStripMenuItem")
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'CopierToolStripMenuItem
        '
        Me.CopierToolStripMenuItem.Image = My.Resources.LigneTypeCopy_16
        Me.CopierToolStripMenuItem.Name = "CopierToolStripMenuItem"
        resources.ApplyResources(Me.CopierToolStripMenuItem, "CopierToolStripMenuItem")
        '
        'CollerToolStripMenuItem
        '
        Me.CollerToolStripMenuItem.Image = My.Resources.LigneTypePaste_16
        Me.CollerToolStripMenuItem.Name = "CollerToolStripMenuItem"
        resources.ApplyResources(Me.CollerToolStripMenuItem, "CollerToolStripMenuItem")
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'MultiplierToolStripMenuItem
        '
        Me.MultiplierToolStripMenuItem.Name = "MultiplierToolStripMenuItem"
        resources.ApplyResources(Me.MultiplierToolStripMenuItem, "MultiplierToolStripMenuItem")
        '
        'ucCTL
        '
        Me.Controls.Add(Me.gbGros)
        Me.Name = "ucCTL"
        resources.ApplyResources(Me, "$this")
        CType(Me.dvLong, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSModCTL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvCoul, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvTail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbGros.ResumeLayout(False)
        CType(Me.pbLigneType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbShorten, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbExpand, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.fgDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ctxMenuLigneType.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
