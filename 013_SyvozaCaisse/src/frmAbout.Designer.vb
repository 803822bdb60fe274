<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
    Inherits Syvoza.slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblWorkingSet As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lblUserDomainName As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblOSVersion As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblMachineName As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblSystemDirectory As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblCurrentDirectory As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblCommandLine As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblVersionInfo As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblAppAccess As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblDB As System.Windows.Forms.Label
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents btUpdate As System.Windows.Forms.Button
    Friend WithEvents C1DockingTab1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1DockingTabPage2 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1DockingTabPage3 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents btUpdateTeamViewer As System.Windows.Forms.Button
    Friend WithEvents lblUserAccess As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblDB = New System.Windows.Forms.Label()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblVersionInfo = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblWorkingSet = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblUserDomainName = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblOSVersion = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblMachineName = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblSystemDirectory = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblCurrentDirectory = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblCommandLine = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblUserAccess = New System.Windows.Forms.Label()
        Me.lblAppAccess = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btUpdate = New System.Windows.Forms.Button()
        Me.C1DockingTab1 = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1DockingTabPage2 = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1DockingTabPage3 = New C1.Win.C1Command.C1DockingTabPage()
        Me.btUpdateTeamViewer = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab1.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        Me.C1DockingTabPage2.SuspendLayout()
        Me.C1DockingTabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        '
        'lblDB
        '
        Me.lblDB.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblDB, "lblDB")
        Me.lblDB.Name = "lblDB"
        '
        'lblServer
        '
        Me.lblServer.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblServer, "lblServer")
        Me.lblServer.Name = "lblServer"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'lblCopyright
        '
        Me.lblCopyright.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblCopyright, "lblCopyright")
        Me.lblCopyright.Name = "lblCopyright"
        '
        'lblDescription
        '
        Me.lblDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.Name = "lblDescription"
        '
        'lblVersionInfo
        '
        Me.lblVersionInfo.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblVersionInfo, "lblVersionInfo")
        Me.lblVersionInfo.Name = "lblVersionInfo"
        '
        'lblTitle
        '
        Me.lblTitle.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.Name = "lblTitle"
        '
        'lblWorkingSet
        '
        Me.lblWorkingSet.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblWorkingSet.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblWorkingSet, "lblWorkingSet")
        Me.lblWorkingSet.Name = "lblWorkingSet"
        '
        'Label21
        '
        Me.Label21.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'lblVersion
        '
        Me.lblVersion.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblVersion.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblVersion, "lblVersion")
        Me.lblVersion.Name = "lblVersion"
        '
        'Label19
        '
        Me.Label19.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'lblUserName
        '
        Me.lblUserName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUserName.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblUserName, "lblUserName")
        Me.lblUserName.Name = "lblUserName"
        '
        'Label17
        '
        Me.Label17.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'lblUserDomainName
        '
        Me.lblUserDomainName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUserDomainName.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblUserDomainName, "lblUserDomainName")
        Me.lblUserDomainName.Name = "lblUserDomainName"
        '
        'Label15
        '
        Me.Label15.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'lblOSVersion
        '
        Me.lblOSVersion.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOSVersion.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblOSVersion, "lblOSVersion")
        Me.lblOSVersion.Name = "lblOSVersion"
        '
        'Label13
        '
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'lblMachineName
        '
        Me.lblMachineName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMachineName.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblMachineName, "lblMachineName")
        Me.lblMachineName.Name = "lblMachineName"
        '
        'Label11
        '
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'lblSystemDirectory
        '
        Me.lblSystemDirectory.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSystemDirectory.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblSystemDirectory, "lblSystemDirectory")
        Me.lblSystemDirectory.Name = "lblSystemDirectory"
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'lblCurrentDirectory
        '
        Me.lblCurrentDirectory.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCurrentDirectory.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblCurrentDirectory, "lblCurrentDirectory")
        Me.lblCurrentDirectory.Name = "lblCurrentDirectory"
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'lblCommandLine
        '
        Me.lblCommandLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCommandLine.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblCommandLine, "lblCommandLine")
        Me.lblCommandLine.Name = "lblCommandLine"
        '
        'Label8
        '
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'lblUserAccess
        '
        resources.ApplyResources(Me.lblUserAccess, "lblUserAccess")
        Me.lblUserAccess.Name = "lblUserAccess"
        '
        'lblAppAccess
        '
        resources.ApplyResources(Me.lblAppAccess, "lblAppAccess")
        Me.lblAppAccess.Name = "lblAppAccess"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btUpdate
        '
        Me.btUpdate.DialogResult = System.Windows.Forms.DialogResult.Retry
        resources.ApplyResources(Me.btUpdate, "btUpdate")
        Me.btUpdate.Name = "btUpdate"
        '
        'C1DockingTab1
        '
        Me.C1DockingTab1.BackColor = System.Drawing.Color.DarkGray
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage1)
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage2)
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage3)
        resources.ApplyResources(Me.C1DockingTab1, "C1DockingTab1")
        Me.C1DockingTab1.Name = "C1DockingTab1"
        Me.C1DockingTab1.SelectedIndex = 2
        Me.C1DockingTab1.SelectedTabBold = True
        Me.C1DockingTab1.TabsSpacing = 5
        Me.C1DockingTab1.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2010
        Me.C1DockingTab1.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1DockingTab1.VisualStyleBase = CType(6, C1.Win.C1Command.VisualStyle)
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Controls.Add(Me.lblDB)
        Me.C1DockingTabPage1.Controls.Add(Me.PictureBox1)
        Me.C1DockingTabPage1.Controls.Add(Me.lblServer)
        Me.C1DockingTabPage1.Controls.Add(Me.lblTitle)
        Me.C1DockingTabPage1.Controls.Add(Me.lblVersionInfo)
        Me.C1DockingTabPage1.Controls.Add(Me.lblCopyright)
        Me.C1DockingTabPage1.Controls.Add(Me.lblDescription)
        resources.ApplyResources(Me.C1DockingTabPage1, "C1DockingTabPage1")
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        '
        'C1DockingTabPage2
        '
        Me.C1DockingTabPage2.Controls.Add(Me.lblWorkingSet)
        Me.C1DockingTabPage2.Controls.Add(Me.lblSystemDirectory)
        Me.C1DockingTabPage2.Controls.Add(Me.Label21)
        Me.C1DockingTabPage2.Controls.Add(Me.Label8)
        Me.C1DockingTabPage2.Controls.Add(Me.lblVersion)
        Me.C1DockingTabPage2.Controls.Add(Me.lblCommandLine)
        Me.C1DockingTabPage2.Controls.Add(Me.Label19)
        Me.C1DockingTabPage2.Controls.Add(Me.Label6)
        Me.C1DockingTabPage2.Controls.Add(Me.lblUserName)
        Me.C1DockingTabPage2.Controls.Add(Me.lblCurrentDirectory)
        Me.C1DockingTabPage2.Controls.Add(Me.Label17)
        Me.C1DockingTabPage2.Controls.Add(Me.Label7)
        Me.C1DockingTabPage2.Controls.Add(Me.lblUserDomainName)
        Me.C1DockingTabPage2.Controls.Add(Me.Label11)
        Me.C1DockingTabPage2.Controls.Add(Me.Label15)
        Me.C1DockingTabPage2.Controls.Add(Me.lblMachineName)
        Me.C1DockingTabPage2.Controls.Add(Me.lblOSVersion)
        Me.C1DockingTabPage2.Controls.Add(Me.Label13)
        resources.ApplyResources(Me.C1DockingTabPage2, "C1DockingTabPage2")
        Me.C1DockingTabPage2.Name = "C1DockingTabPage2"
        '
        'C1DockingTabPage3
        '
        Me.C1DockingTabPage3.Controls.Add(Me.GroupBox1)
        Me.C1DockingTabPage3.Controls.Add(Me.lblUserAccess)
        Me.C1DockingTabPage3.Controls.Add(Me.Label1)
        Me.C1DockingTabPage3.Controls.Add(Me.lblAppAccess)
        Me.C1DockingTabPage3.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.C1DockingTabPage3, "C1DockingTabPage3")
        Me.C1DockingTabPage3.Name = "C1DockingTabPage3"
        '
        'btUpdateTeamViewer
        '
        Me.btUpdateTeamViewer.DialogResult = System.Windows.Forms.DialogResult.Ignore
        resources.ApplyResources(Me.btUpdateTeamViewer, "btUpdateTeamViewer")
        Me.btUpdateTeamViewer.Name = "btUpdateTeamViewer"
        '
        'frmAbout
        '
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.btnOK
        Me.Controls.Add(Me.btUpdateTeamViewer)
        Me.Controls.Add(Me.C1DockingTab1)
        Me.Controls.Add(Me.btUpdate)
        Me.Controls.Add(Me.btnOK)
        Me.Name = "frmAbout"
        Me.VisualStyleHolder = CType(1, C1.Win.C1Ribbon.VisualStyle)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab1.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        Me.C1DockingTabPage2.ResumeLayout(False)
        Me.C1DockingTabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
