<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRechBLClient
    Inherits Syvoza.Detail.dtBons2.frmRechBonClient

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRechBLClient))
        Me.chkAvecFact = New System.Windows.Forms.CheckBox()
        Me.DSRechBLClient = New C1.Data.C1DataSet()
        Me.dvLivrClient = New C1.Data.C1DataView()
        Me.lblGain = New System.Windows.Forms.Label()
        Me.pnlCA = New System.Windows.Forms.Panel()
        Me.btMerge = New System.Windows.Forms.Button()
        Me.tbLot = New System.Windows.Forms.TextBox()
        Me.lblLot = New System.Windows.Forms.Label()
        CType(Me.lblSolde, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSolde.SuspendLayout()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSRechBLClient, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvLivrClient, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCA.SuspendLayout()
        Me.SuspendLayout()
        '
        'ucDateSel
        '
        resources.ApplyResources(Me.ucDateSel, "ucDateSel")
        '
        'lblSolde
        '
        resources.ApplyResources(Me.lblSolde, "lblSolde")
        '
        'pnlSolde
        '
        Me.pnlSolde.BackColor = System.Drawing.Color.Blue
        Me.pnlSolde.Controls.Add(Me.pnlCA)
        resources.ApplyResources(Me.pnlSolde, "pnlSolde")
        Me.pnlSolde.Controls.SetChildIndex(Me.pnlCA, 0)
        Me.pnlSolde.Controls.SetChildIndex(Me.Label1, 0)
        Me.pnlSolde.Controls.SetChildIndex(Me.lblSolde, 0)
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        '
        'chkGroup
        '
        resources.ApplyResources(Me.chkGroup, "chkGroup")
        '
        'tbObs
        '
        resources.ApplyResources(Me.tbObs, "tbObs")
        '
        'btSelectionSplit
        '
        resources.ApplyResources(Me.btSelectionSplit, "btSelectionSplit")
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
        Me.szDialog.Controls.Add(Me.lblLot)
        Me.szDialog.Controls.Add(Me.tbLot)
        Me.szDialog.Controls.Add(Me.btMerge)
        Me.szDialog.Controls.Add(Me.chkAvecFact)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btSelectionSplit, 0)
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
        Me.szDialog.Controls.SetChildIndex(Me.btMerge, 0)
        Me.szDialog.Controls.SetChildIndex(Me.tbLot, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblLot, 0)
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
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 402)
        Me.C1StatusBar1.Size = New System.Drawing.Size(637, 23)
        '
        'chkAvecFact
        '
        Me.chkAvecFact.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkAvecFact, "chkAvecFact")
        Me.chkAvecFact.Name = "chkAvecFact"
        '
        'DSRechBLClient
        '
        Me.DSRechBLClient.DataLibrary = "slDataLibrary"
        Me.DSRechBLClient.DataLibraryUrl = ""
        Me.DSRechBLClient.DataSetDef = "DSRechBLClient"
        Me.DSRechBLClient.FillOnRequest = False
        Me.DSRechBLClient.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSRechBLClient.Name = "DSRechBLClient"
        Me.DSRechBLClient.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSRechBLClient.SchemaDef = Nothing
        '
        'dvLivrClient
        '
        Me.dvLivrClient.AllowAddNew = False
        Me.dvLivrClient.AllowDelete = False
        Me.dvLivrClient.DataSet = Me.DSRechBLClient
        Me.dvLivrClient.ReadOnly = True
        Me.dvLivrClient.TableName = ""
        Me.dvLivrClient.TableViewName = "RechLivClient"
        '
        'lblGain
        '
        Me.lblGain.BackColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.lblGain, "lblGain")
        Me.lblGain.ForeColor = System.Drawing.Color.GhostWhite
        Me.lblGain.Name = "lblGain"
        '
        'pnlCA
        '
        Me.pnlCA.BackColor = System.Drawing.Color.Blue
        Me.pnlCA.Controls.Add(Me.lblGain)
        resources.ApplyResources(Me.pnlCA, "pnlCA")
        Me.pnlCA.Name = "pnlCA"
        '
        'btMerge
        '
        resources.ApplyResources(Me.btMerge, "btMerge")
        Me.btMerge.Name = "btMerge"
        Me.btMerge.UseVisualStyleBackColor = True
        '
        'tbLot
        '
        resources.ApplyResources(Me.tbLot, "tbLot")
        Me.tbLot.Name = "tbLot"
        '
        'lblLot
        '
        resources.ApplyResources(Me.lblLot, "lblLot")
        Me.lblLot.Name = "lblLot"
        '
        'frmRechBLClient
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmRechBLClient"
        CType(Me.lblSolde, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSolde.ResumeLayout(False)
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSRechBLClient, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvLivrClient, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCA.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Friend WithEvents chkAvecFact As System.Windows.Forms.CheckBox
    Friend WithEvents DSRechBLClient As C1.Data.C1DataSet
    Friend WithEvents dvLivrClient As C1.Data.C1DataView
    Protected Friend WithEvents pnlCA As System.Windows.Forms.Panel
    Friend WithEvents lblGain As System.Windows.Forms.Label
    Protected Friend WithEvents btMerge As System.Windows.Forms.Button
    Protected Friend WithEvents lblLot As System.Windows.Forms.Label
    Protected Friend WithEvents tbLot As System.Windows.Forms.TextBox
End Class
