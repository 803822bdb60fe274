<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
    Inherits slBase.frmBaseDlg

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblDB = New System.Windows.Forms.Label()
        Me.lblServer = New System.Windows.Forms.Label()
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
        Me.lblUserAccess = New System.Windows.Forms.Label()
        Me.lblAppAccess = New System.Windows.Forms.Label()
        Me.btUpdate = New System.Windows.Forms.Button()
        Me.C1DockingTab1 = New C1.Win.C1Command.C1DockingTab()
        Me.dtpGeneral = New C1.Win.C1Command.C1DockingTabPage()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.dtpEnv = New C1.Win.C1Command.C1DockingTabPage()
        Me.dtpRights = New C1.Win.C1Command.C1DockingTabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btUpdateTeamViewer = New System.Windows.Forms.Button()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab1.SuspendLayout()
        Me.dtpGeneral.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtpEnv.SuspendLayout()
        Me.dtpRights.SuspendLayout()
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
        Me.lblDB.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblDB, "lblDB")
        Me.lblDB.Name = "lblDB"
        '
        'lblServer
        '
        Me.lblServer.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblServer, "lblServer")
        Me.lblServer.Name = "lblServer"
        '
        'lblCopyright
        '
        Me.lblCopyright.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblCopyright, "lblCopyright")
        Me.lblCopyright.Name = "lblCopyright"
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.Name = "lblDescription"
        '
        'lblVersionInfo
        '
        Me.lblVersionInfo.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblVersionInfo, "lblVersionInfo")
        Me.lblVersionInfo.Name = "lblVersionInfo"
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.Name = "lblTitle"
        '
        'lblWorkingSet
        '
        Me.lblWorkingSet.BackColor = System.Drawing.Color.Transparent
        Me.lblWorkingSet.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblWorkingSet, "lblWorkingSet")
        Me.lblWorkingSet.Name = "lblWorkingSet"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblVersion, "lblVersion")
        Me.lblVersion.Name = "lblVersion"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'lblUserName
        '
        Me.lblUserName.BackColor = System.Drawing.Color.Transparent
        Me.lblUserName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblUserName, "lblUserName")
        Me.lblUserName.Name = "lblUserName"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'lblUserDomainName
        '
        Me.lblUserDomainName.BackColor = System.Drawing.Color.Transparent
        Me.lblUserDomainName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblUserDomainName, "lblUserDomainName")
        Me.lblUserDomainName.Name = "lblUserDomainName"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'lblOSVersion
        '
        Me.lblOSVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblOSVersion.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblOSVersion, "lblOSVersion")
        Me.lblOSVersion.Name = "lblOSVersion"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'lblMachineName
        '
        Me.lblMachineName.BackColor = System.Drawing.Color.Transparent
        Me.lblMachineName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblMachineName, "lblMachineName")
        Me.lblMachineName.Name = "lblMachineName"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'lblSystemDirectory
        '
        Me.lblSystemDirectory.BackColor = System.Drawing.Color.Transparent
        Me.lblSystemDirectory.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblSystemDirectory, "lblSystemDirectory")
        Me.lblSystemDirectory.Name = "lblSystemDirectory"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'lblCurrentDirectory
        '
        Me.lblCurrentDirectory.BackColor = System.Drawing.Color.Transparent
        Me.lblCurrentDirectory.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblCurrentDirectory, "lblCurrentDirectory")
        Me.lblCurrentDirectory.Name = "lblCurrentDirectory"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'lblCommandLine
        '
        Me.lblCommandLine.BackColor = System.Drawing.Color.Transparent
        Me.lblCommandLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblCommandLine, "lblCommandLine")
        Me.lblCommandLine.Name = "lblCommandLine"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'lblUserAccess
        '
        Me.lblUserAccess.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblUserAccess, "lblUserAccess")
        Me.lblUserAccess.Name = "lblUserAccess"
        '
        'lblAppAccess
        '
        Me.lblAppAccess.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblAppAccess, "lblAppAccess")
        Me.lblAppAccess.Name = "lblAppAccess"
        '
        'btUpdate
        '
        Me.btUpdate.DialogResult = System.Windows.Forms.DialogResult.Retry
        resources.ApplyResources(Me.btUpdate, "btUpdate")
        Me.btUpdate.Name = "btUpdate"
        '
        'C1DockingTab1
        '
        Me.C1DockingTab1.Controls.Add(Me.dtpGeneral)
        Me.C1DockingTab1.Controls.Add(Me.dtpEnv)
        Me.C1DockingTab1.Controls.Add(Me.dtpRights)
        resources.ApplyResources(Me.C1DockingTab1, "C1DockingTab1")
        Me.C1DockingTab1.Name = "C1DockingTab1"
        Me.C1DockingTab1.TabsSpacing = 5
        Me.C1DockingTab1.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2010
        Me.C1DockingTab1.VisualStyleBase = CType(6, C1.Win.C1Command.VisualStyle)
        '
        'dtpGeneral
        '
        Me.dtpGeneral.Controls.Add(Me.lblDB)
        Me.dtpGeneral.Controls.Add(Me.PictureBox1)
        Me.dtpGeneral.Controls.Add(Me.lblCopyright)
        Me.dtpGeneral.Controls.Add(Me.lblTitle)
        Me.dtpGeneral.Controls.Add(Me.lblDescription)
        Me.dtpGeneral.Controls.Add(Me.lblServer)
        Me.dtpGeneral.Controls.Add(Me.lblVersionInfo)
        resources.ApplyResources(Me.dtpGeneral, "dtpGeneral")
        Me.dtpGeneral.Name = "dtpGeneral"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'dtpEnv
        '
        Me.dtpEnv.Controls.Add(Me.lblWorkingSet)
        Me.dtpEnv.Controls.Add(Me.lblUserName)
        Me.dtpEnv.Controls.Add(Me.Label21)
        Me.dtpEnv.Controls.Add(Me.Label8)
        Me.dtpEnv.Controls.Add(Me.lblVersion)
        Me.dtpEnv.Controls.Add(Me.lblCommandLine)
        Me.dtpEnv.Controls.Add(Me.Label19)
        Me.dtpEnv.Controls.Add(Me.Label6)
        Me.dtpEnv.Controls.Add(Me.lblCurrentDirectory)
        Me.dtpEnv.Controls.Add(Me.Label17)
        Me.dtpEnv.Controls.Add(Me.Label7)
        Me.dtpEnv.Controls.Add(Me.lblUserDomainName)
        Me.dtpEnv.Controls.Add(Me.lblSystemDirectory)
        Me.dtpEnv.Controls.Add(Me.Label15)
        Me.dtpEnv.Controls.Add(Me.Label11)
        Me.dtpEnv.Controls.Add(Me.lblOSVersion)
        Me.dtpEnv.Controls.Add(Me.lblMachineName)
        Me.dtpEnv.Controls.Add(Me.Label13)
        resources.ApplyResources(Me.dtpEnv, "dtpEnv")
        Me.dtpEnv.Name = "dtpEnv"
        '
        'dtpRights
        '
        Me.dtpRights.Controls.Add(Me.GroupBox2)
        Me.dtpRights.Controls.Add(Me.lblUserAccess)
        Me.dtpRights.Controls.Add(Me.lblAppAccess)
        resources.ApplyResources(Me.dtpRights, "dtpRights")
        Me.dtpRights.Name = "dtpRights"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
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
        Me.CancelButton = Me.btnOK
        Me.Controls.Add(Me.btUpdateTeamViewer)
        Me.Controls.Add(Me.C1DockingTab1)
        Me.Controls.Add(Me.btUpdate)
        Me.Controls.Add(Me.btnOK)
        Me.Name = "frmAbout"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab1.ResumeLayout(False)
        Me.dtpGeneral.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtpEnv.ResumeLayout(False)
        Me.dtpRights.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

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
    Friend WithEvents lblAppAccess As System.Windows.Forms.Label
    Friend WithEvents lblDB As System.Windows.Forms.Label
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents btUpdate As System.Windows.Forms.Button
    Friend WithEvents C1DockingTab1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents dtpGeneral As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents dtpEnv As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents dtpRights As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents btUpdateTeamViewer As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lblUserAccess As Label
End Class
