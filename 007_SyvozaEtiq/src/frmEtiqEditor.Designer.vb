Partial Class frmEtiqEditor
    Inherits Syvoza.slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEtiqEditor))
        Me.C1Ribbon1 = New C1.Win.C1Ribbon.C1Ribbon
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat
        Me.RibbonTab1 = New C1.Win.C1Ribbon.RibbonTab
        Me.RibbonGroup3 = New C1.Win.C1Ribbon.RibbonGroup
        Me.RibbonToolBar1 = New C1.Win.C1Ribbon.RibbonToolBar
        Me.cmd_EtiqOpen = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator
        Me.cmd_EtiqSave = New C1.Win.C1Ribbon.RibbonButton
        Me.cmd_EtiqCopy = New C1.Win.C1Ribbon.RibbonButton
        Me.cmd_EtiqDelete = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator
        Me.cmd_EtiqPreview = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonGroup2 = New C1.Win.C1Ribbon.RibbonGroup
        Me.cmd_EtiqNew = New C1.Win.C1Ribbon.RibbonButton
        Me.cmd_EtiqSelectCode = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup
        Me.cmd_FidelNew = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonGroup6 = New C1.Win.C1Ribbon.RibbonGroup
        Me.cmd_DeleteControl = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonGroup7 = New C1.Win.C1Ribbon.RibbonGroup
        Me.cmd_ColisNew = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonTab2 = New C1.Win.C1Ribbon.RibbonTab
        Me.RibbonGroup5 = New C1.Win.C1Ribbon.RibbonGroup
        Me.cmd_FileLayouts = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonSeparator3 = New C1.Win.C1Ribbon.RibbonSeparator
        Me.cmd_TauxMarqueMin = New C1.Win.C1Ribbon.RibbonButton
        Me.cmd_DefaultEtiq = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonStyleMenu = New C1.Win.C1Ribbon.RibbonMenu
        Me.ribbonToggleGroup2 = New C1.Win.C1Ribbon.RibbonToggleGroup
        Me.Office2007BlueStyleButton = New C1.Win.C1Ribbon.RibbonToggleButton
        Me.Office2007SilverStyleButton = New C1.Win.C1Ribbon.RibbonToggleButton
        Me.Office2007BlackStyleButton = New C1.Win.C1Ribbon.RibbonToggleButton
        Me.RibbonGroup4 = New C1.Win.C1Ribbon.RibbonGroup
        Me.cmd_Export = New C1.Win.C1Ribbon.RibbonButton
        Me.cmd_Import = New C1.Win.C1Ribbon.RibbonButton
        Me.cmd_EtiqSelectPRFunction = New C1.Win.C1Ribbon.RibbonButton
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.C1Ribbon1.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.C1Ribbon1.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.C1Ribbon1.Location = New System.Drawing.Point(0, 0)
        Me.C1Ribbon1.Name = "C1Ribbon1"
        Me.C1Ribbon1.QatHolder = Me.RibbonQat1
        Me.C1Ribbon1.Size = New System.Drawing.Size(1117, 152)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTab1)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTab2)
        Me.RibbonApplicationMenu1.LargeImage = My.Resources.Syvoza_32
        Me.RibbonApplicationMenu1.Name = "RibbonApplicationMenu1"
        Me.RibbonConfigToolBar1.Name = "RibbonConfigToolBar1"
        Me.RibbonConfigToolBar1.Visible = False
        Me.RibbonQat1.Name = "RibbonQat1"
        Me.RibbonQat1.Visible = False
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup3)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup2)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup1)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup6)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup7)
        Me.RibbonTab1.Name = "RibbonTab1"
        resources.ApplyResources(Me.RibbonTab1, "RibbonTab1")
        Me.RibbonGroup3.Items.Add(Me.RibbonToolBar1)
        Me.RibbonGroup3.Items.Add(Me.cmd_EtiqOpen)
        Me.RibbonGroup3.Items.Add(Me.RibbonSeparator2)
        Me.RibbonGroup3.Items.Add(Me.cmd_EtiqSave)
        Me.RibbonGroup3.Items.Add(Me.cmd_EtiqCopy)
        Me.RibbonGroup3.Items.Add(Me.cmd_EtiqDelete)
        Me.RibbonGroup3.Items.Add(Me.RibbonSeparator1)
        Me.RibbonGroup3.Items.Add(Me.cmd_EtiqPreview)
        Me.RibbonGroup3.Name = "RibbonGroup3"
        resources.ApplyResources(Me.RibbonGroup3, "RibbonGroup3")
        Me.RibbonToolBar1.Name = "RibbonToolBar1"
        Me.cmd_EtiqOpen.LargeImage = CType(resources.GetObject("cmd_EtiqOpen.LargeImage"), System.Drawing.Image)
        Me.cmd_EtiqOpen.Name = "cmd_EtiqOpen"
        resources.ApplyResources(Me.cmd_EtiqOpen, "cmd_EtiqOpen")
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        Me.cmd_EtiqSave.LargeImage = CType(resources.GetObject("cmd_EtiqSave.LargeImage"), System.Drawing.Image)
        Me.cmd_EtiqSave.Name = "cmd_EtiqSave"
        resources.ApplyResources(Me.cmd_EtiqSave, "cmd_EtiqSave")
        Me.cmd_EtiqCopy.LargeImage = CType(resources.GetObject("cmd_EtiqCopy.LargeImage"), System.Drawing.Image)
        Me.cmd_EtiqCopy.Name = "cmd_EtiqCopy"
        resources.ApplyResources(Me.cmd_EtiqCopy, "cmd_EtiqCopy")
        Me.cmd_EtiqDelete.LargeImage = CType(resources.GetObject("cmd_EtiqDelete.LargeImage"), System.Drawing.Image)
        Me.cmd_EtiqDelete.Name = "cmd_EtiqDelete"
        resources.ApplyResources(Me.cmd_EtiqDelete, "cmd_EtiqDelete")
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        Me.cmd_EtiqPreview.LargeImage = CType(resources.GetObject("cmd_EtiqPreview.LargeImage"), System.Drawing.Image)
        Me.cmd_EtiqPreview.Name = "cmd_EtiqPreview"
        resources.ApplyResources(Me.cmd_EtiqPreview, "cmd_EtiqPreview")
        Me.RibbonGroup2.Items.Add(Me.cmd_EtiqNew)
        Me.RibbonGroup2.Items.Add(Me.cmd_EtiqSelectCode)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        resources.ApplyResources(Me.RibbonGroup2, "RibbonGroup2")
        Me.cmd_EtiqNew.LargeImage = My.Resources.NewEtiq_32
        Me.cmd_EtiqNew.Name = "cmd_EtiqNew"
        resources.ApplyResources(Me.cmd_EtiqNew, "cmd_EtiqNew")
        Me.cmd_EtiqSelectCode.LargeImage = CType(resources.GetObject("cmd_EtiqSelectCode.LargeImage"), System.Drawing.Image)
        Me.cmd_EtiqSelectCode.Name = "cmd_EtiqSelectCode"
        resources.ApplyResources(Me.cmd_EtiqSelectCode, "cmd_EtiqSelectCode")
        Me.RibbonGroup1.Items.Add(Me.cmd_FidelNew)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        resources.ApplyResources(Me.RibbonGroup1, "RibbonGroup1")
        Me.cmd_FidelNew.LargeImage = My.Resources.NewFidel_32
        Me.cmd_FidelNew.Name = "cmd_FidelNew"
        resources.ApplyResources(Me.cmd_FidelNew, "cmd_FidelNew")
        Me.RibbonGroup6.Items.Add(Me.cmd_DeleteControl)
        Me.RibbonGroup6.Name = "RibbonGroup6"
        resources.ApplyResources(Me.RibbonGroup6, "RibbonGroup6")
        Me.cmd_DeleteControl.LargeImage = CType(resources.GetObject("cmd_DeleteControl.LargeImage"), System.Drawing.Image)
        Me.cmd_DeleteControl.Name = "cmd_DeleteControl"
        resources.ApplyResources(Me.cmd_DeleteControl, "cmd_DeleteControl")
        Me.RibbonGroup7.Items.Add(Me.cmd_ColisNew)
        Me.RibbonGroup7.Items.Add(Me.cmd_EtiqSelectPRFunction)
        Me.RibbonGroup7.Name = "RibbonGroup7"
        resources.ApplyResources(Me.RibbonGroup7, "RibbonGroup7")
        Me.cmd_ColisNew.LargeImage = My.Resources.NewColis_32
        Me.cmd_ColisNew.Name = "cmd_ColisNew"
        resources.ApplyResources(Me.cmd_ColisNew, "cmd_ColisNew")
        Me.RibbonTab2.Groups.Add(Me.RibbonGroup5)
        Me.RibbonTab2.Groups.Add(Me.RibbonGroup4)
        Me.RibbonTab2.Name = "RibbonTab2"
        resources.ApplyResources(Me.RibbonTab2, "RibbonTab2")
        Me.RibbonGroup5.Items.Add(Me.cmd_FileLayouts)
        Me.RibbonGroup5.Items.Add(Me.RibbonSeparator3)
        Me.RibbonGroup5.Items.Add(Me.cmd_TauxMarqueMin)
        Me.RibbonGroup5.Items.Add(Me.cmd_DefaultEtiq)
        Me.RibbonGroup5.Items.Add(Me.RibbonStyleMenu)
        Me.RibbonGroup5.Name = "RibbonGroup5"
        resources.ApplyResources(Me.RibbonGroup5, "RibbonGroup5")
        Me.cmd_FileLayouts.LargeImage = CType(resources.GetObject("cmd_FileLayouts.LargeImage"), System.Drawing.Image)
        Me.cmd_FileLayouts.Name = "cmd_FileLayouts"
        resources.ApplyResources(Me.cmd_FileLayouts, "cmd_FileLayouts")
        Me.RibbonSeparator3.Name = "RibbonSeparator3"
        Me.cmd_TauxMarqueMin.LargeImage = CType(resources.GetObject("cmd_TauxMarqueMin.LargeImage"), System.Drawing.Image)
        Me.cmd_TauxMarqueMin.Name = "cmd_TauxMarqueMin"
        resources.ApplyResources(Me.cmd_TauxMarqueMin, "cmd_TauxMarqueMin")
        Me.cmd_DefaultEtiq.LargeImage = CType(resources.GetObject("cmd_DefaultEtiq.LargeImage"), System.Drawing.Image)
        Me.cmd_DefaultEtiq.Name = "cmd_DefaultEtiq"
        resources.ApplyResources(Me.cmd_DefaultEtiq, "cmd_DefaultEtiq")
        Me.RibbonStyleMenu.Items.Add(Me.ribbonToggleGroup2)
        Me.RibbonStyleMenu.LargeImage = CType(resources.GetObject("RibbonStyleMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonStyleMenu.Name = "RibbonStyleMenu"
        resources.ApplyResources(Me.RibbonStyleMenu, "RibbonStyleMenu")
        Me.ribbonToggleGroup2.Items.Add(Me.Office2007BlueStyleButton)
        Me.ribbonToggleGroup2.Items.Add(Me.Office2007SilverStyleButton)
        Me.ribbonToggleGroup2.Items.Add(Me.Office2007BlackStyleButton)
        Me.ribbonToggleGroup2.Name = "ribbonToggleGroup2"
        Me.Office2007BlueStyleButton.Name = "Office2007BlueStyleButton"
        Me.Office2007BlueStyleButton.Pressed = True
        resources.ApplyResources(Me.Office2007BlueStyleButton, "Office2007BlueStyleButton")
        Me.Office2007SilverStyleButton.Name = "Office2007SilverStyleButton"
        resources.ApplyResources(Me.Office2007SilverStyleButton, "Office2007SilverStyleButton")
        Me.Office2007BlackStyleButton.Name = "Office2007BlackStyleButton"
        resources.ApplyResources(Me.Office2007BlackStyleButton, "Office2007BlackStyleButton")
        Me.RibbonGroup4.Items.Add(Me.cmd_Export)
        Me.RibbonGroup4.Items.Add(Me.cmd_Import)
        Me.RibbonGroup4.Name = "RibbonGroup4"
        resources.ApplyResources(Me.RibbonGroup4, "RibbonGroup4")
        Me.cmd_Export.LargeImage = CType(resources.GetObject("cmd_Export.LargeImage"), System.Drawing.Image)
        Me.cmd_Export.Name = "cmd_Export"
        resources.ApplyResources(Me.cmd_Export, "cmd_Export")
        Me.cmd_Import.LargeImage = CType(resources.GetObject("cmd_Import.LargeImage"), System.Drawing.Image)
        Me.cmd_Import.Name = "cmd_Import"
        resources.ApplyResources(Me.cmd_Import, "cmd_Import")
        Me.cmd_EtiqSelectPRFunction.LargeImage = CType(resources.GetObject("cmd_EtiqSelectPRFunction.LargeImage"), System.Drawing.Image)
        Me.cmd_EtiqSelectPRFunction.Name = "cmd_EtiqSelectPRFunction"
        resources.ApplyResources(Me.cmd_EtiqSelectPRFunction, "cmd_EtiqSelectPRFunction")
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.DarkGray
        Me.Controls.Add(Me.C1Ribbon1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.IsMdiContainer = True
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "frmEtiqEditor"
        Me.ShowInTaskbar = True
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Black
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents C1Ribbon1 As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents RibbonApplicationMenu1 As C1.Win.C1Ribbon.RibbonApplicationMenu
    Friend WithEvents RibbonConfigToolBar1 As C1.Win.C1Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Friend WithEvents RibbonTab1 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup3 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonGroup2 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cmd_EtiqSave As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_EtiqCopy As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_EtiqSelectCode As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonGroup1 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonTab2 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup5 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cmd_FileLayouts As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_DeleteControl As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup4 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cmd_Export As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_Import As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonToolBar1 As C1.Win.C1Ribbon.RibbonToolBar
    Friend WithEvents RibbonGroup6 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cmd_EtiqOpen As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_EtiqDelete As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_EtiqPreview As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_EtiqNew As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_TauxMarqueMin As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator3 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_DefaultEtiq As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonStyleMenu As C1.Win.C1Ribbon.RibbonMenu
    Friend WithEvents ribbonToggleGroup2 As C1.Win.C1Ribbon.RibbonToggleGroup
    Friend WithEvents Office2007BlueStyleButton As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents Office2007SilverStyleButton As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents Office2007BlackStyleButton As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents RibbonGroup7 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cmd_ColisNew As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_EtiqSelectPRFunction As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_FidelNew As C1.Win.C1Ribbon.RibbonButton
End Class
