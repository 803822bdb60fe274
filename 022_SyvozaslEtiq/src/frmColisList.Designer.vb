Partial Class frmColisList
    Inherits Syvoza.slBaseGrid.frmBaseRech

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents DSColisPrint As C1.Data.C1DataSet
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btAddArt As System.Windows.Forms.Button
    Friend WithEvents btPrintEtiq As System.Windows.Forms.Button
    Friend WithEvents dvColisPrintList As C1.Data.C1DataView
    Friend WithEvents btDelEtiq As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmColisList))
        Me.DSColisPrint = New C1.Data.C1DataSet
        Me.btAddArt = New System.Windows.Forms.Button
        Me.btDelEtiq = New System.Windows.Forms.Button
        Me.btPrintEtiq = New System.Windows.Forms.Button
        Me.dvColisPrintList = New C1.Data.C1DataView
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSColisPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvColisPrintList, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.fgResult.Tree.Style = CType(0, C1.Win.C1FlexGrid.TreeStyleFlags)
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
        'C1StatusBar1
        '
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 386)
        Me.C1StatusBar1.Size = New System.Drawing.Size(688, 23)
        '
        'DSColisPrint
        '
        Me.DSColisPrint.BindingContextCtrl = Me
        Me.DSColisPrint.DataLibrary = "slDataLibrary"
        Me.DSColisPrint.DataLibraryUrl = ""
        Me.DSColisPrint.DataSetDef = "DSColisPrint"
        Me.DSColisPrint.FillOnRequest = False
        Me.DSColisPrint.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSColisPrint.Name = "DSColisPrint"
        Me.DSColisPrint.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSColisPrint.SchemaDef = Nothing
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
        'dvColisPrintList
        '
        Me.dvColisPrintList.DataSet = Me.DSColisPrint
        Me.dvColisPrintList.TableName = ""
        Me.dvColisPrintList.TableViewName = "ColisPrintList"
        '
        'frmColisList
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmColisList"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSColisPrint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvColisPrintList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
