Imports System.ComponentModel
Imports Syvoza.slTools
Imports Syvoza.slBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMessageCreate
    Inherits Syvoza.slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMessageCreate))
        Me.gbDisplay = New System.Windows.Forms.GroupBox()
        Me.chkDetail = New System.Windows.Forms.CheckBox()
        Me.chkCaisses = New System.Windows.Forms.CheckBox()
        Me.fgPostes = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.dvPoste = New C1.Data.C1DataView()
        Me.DSPoste = New C1.Data.C1DataSet()
        Me.tbMessage = New System.Windows.Forms.TextBox()
        Me.btSend = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btSelectAll = New System.Windows.Forms.Button()
        Me.btCleanSelection = New System.Windows.Forms.Button()
        Me.pnlPostes = New System.Windows.Forms.Panel()
        Me.tbTitle = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gbDisplay.SuspendLayout()
        CType(Me.fgPostes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvPoste, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSPoste, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPostes.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbDisplay
        '
        Me.gbDisplay.Controls.Add(Me.chkDetail)
        Me.gbDisplay.Controls.Add(Me.chkCaisses)
        Me.gbDisplay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbDisplay.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbDisplay, "gbDisplay")
        Me.gbDisplay.Name = "gbDisplay"
        Me.gbDisplay.TabStop = False
        '
        'chkDetail
        '
        Me.chkDetail.Checked = True
        Me.chkDetail.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.chkDetail, "chkDetail")
        Me.chkDetail.Name = "chkDetail"
        '
        'chkCaisses
        '
        Me.chkCaisses.Checked = True
        Me.chkCaisses.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.chkCaisses, "chkCaisses")
        Me.chkCaisses.Name = "chkCaisses"
        '
        'fgPostes
        '
        Me.fgPostes.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgPostes, "fgPostes")
        Me.fgPostes.DataSource = Me.dvPoste
        Me.fgPostes.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.fgPostes.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.fgPostes.Name = "fgPostes"
        Me.fgPostes.Rows.Count = 1
        Me.fgPostes.Rows.DefaultSize = 17
        Me.fgPostes.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgPostes.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        '
        'dvPoste
        '
        Me.dvPoste.AllowAddNew = False
        Me.dvPoste.AllowDelete = False
        Me.dvPoste.BindingContextCtrl = Me
        Me.dvPoste.DataSet = Me.DSPoste
        Me.dvPoste.Sort = "description"
        Me.dvPoste.TableName = ""
        Me.dvPoste.TableViewName = "Poste"
        '
        'DSPoste
        '
        Me.DSPoste.BindingContextCtrl = Me
        Me.DSPoste.CaseSensitive = False
        Me.DSPoste.DataLibrary = "slDataLibrary"
        Me.DSPoste.DataLibraryUrl = ""
        Me.DSPoste.DataSetDef = "DSPoste"
        Me.DSPoste.FillOnRequest = False
        Me.DSPoste.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSPoste.Name = "DSPoste"
        Me.DSPoste.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSPoste.SchemaDef = Nothing
        '
        'tbMessage
        '
        Me.tbMessage.AcceptsReturn = True
        Me.tbMessage.AcceptsTab = True
        resources.ApplyResources(Me.tbMessage, "tbMessage")
        Me.tbMessage.Name = "tbMessage"
        '
        'btSend
        '
        resources.ApplyResources(Me.btSend, "btSend")
        Me.btSend.Name = "btSend"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'btSelectAll
        '
        resources.ApplyResources(Me.btSelectAll, "btSelectAll")
        Me.btSelectAll.Name = "btSelectAll"
        '
        'btCleanSelection
        '
        resources.ApplyResources(Me.btCleanSelection, "btCleanSelection")
        Me.btCleanSelection.Name = "btCleanSelection"
        '
        'pnlPostes
        '
        Me.pnlPostes.Controls.Add(Me.btCleanSelection)
        Me.pnlPostes.Controls.Add(Me.fgPostes)
        Me.pnlPostes.Controls.Add(Me.gbDisplay)
        Me.pnlPostes.Controls.Add(Me.btSelectAll)
        resources.ApplyResources(Me.pnlPostes, "pnlPostes")
        Me.pnlPostes.Name = "pnlPostes"
        '
        'tbTitle
        '
        Me.tbTitle.AcceptsReturn = True
        Me.tbTitle.AcceptsTab = True
        resources.ApplyResources(Me.tbTitle, "tbTitle")
        Me.tbTitle.Name = "tbTitle"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'frmMessageCreate
        '
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.FromArgb(192, 192, 255)
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbTitle)
        Me.Controls.Add(Me.tbMessage)
        Me.Controls.Add(Me.pnlPostes)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btSend)
        Me.Name = "frmMessageCreate"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        Me.gbDisplay.ResumeLayout(False)
        CType(Me.fgPostes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvPoste, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSPoste, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPostes.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents gbDisplay As System.Windows.Forms.GroupBox
    Friend WithEvents tbMessage As System.Windows.Forms.TextBox
    Friend WithEvents btSend As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btSelectAll As System.Windows.Forms.Button
    Friend WithEvents btCleanSelection As System.Windows.Forms.Button
    Friend WithEvents dvPoste As C1.Data.C1DataView
    Friend WithEvents DSPoste As C1.Data.C1DataSet
    Friend WithEvents fgPostes As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents pnlPostes As System.Windows.Forms.Panel
    Friend WithEvents chkDetail As System.Windows.Forms.CheckBox
    Friend WithEvents chkCaisses As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbTitle As System.Windows.Forms.TextBox
End Class
