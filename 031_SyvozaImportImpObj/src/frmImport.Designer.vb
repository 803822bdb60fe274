<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImport
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents rbCateg As System.Windows.Forms.RadioButton
    Friend WithEvents rbCaisse As System.Windows.Forms.RadioButton
    Friend WithEvents chkPartial As System.Windows.Forms.CheckBox
    Friend WithEvents chkCheckData As System.Windows.Forms.CheckBox
    Friend WithEvents btPreview As System.Windows.Forms.Button
    Friend WithEvents btImport As System.Windows.Forms.Button
    Friend WithEvents btStop As System.Windows.Forms.Button
    Friend WithEvents btOptions As System.Windows.Forms.Button
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents lblDirs As System.Windows.Forms.Label
    Friend WithEvents lstFiles As System.Windows.Forms.ListBox
    Friend WithEvents lsvResult As System.Windows.Forms.ListView
    Friend WithEvents fgResult As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents pbFile As System.Windows.Forms.ProgressBar
    Friend WithEvents pbGeneral As System.Windows.Forms.ProgressBar
    Friend WithEvents txtWarnings As System.Windows.Forms.TextBox
    Friend WithEvents tmRefresh As System.Windows.Forms.Timer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.rbCateg = New System.Windows.Forms.RadioButton
        Me.rbCaisse = New System.Windows.Forms.RadioButton
        Me.chkPartial = New System.Windows.Forms.CheckBox
        Me.chkCheckData = New System.Windows.Forms.CheckBox
        Me.btPreview = New System.Windows.Forms.Button
        Me.btImport = New System.Windows.Forms.Button
        Me.btStop = New System.Windows.Forms.Button
        Me.btOptions = New System.Windows.Forms.Button
        Me.btClose = New System.Windows.Forms.Button
        Me.lblDirs = New System.Windows.Forms.Label
        Me.lstFiles = New System.Windows.Forms.ListBox
        Me.lsvResult = New System.Windows.Forms.ListView
        Me.fgResult = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.lblFile = New System.Windows.Forms.Label
        Me.pbFile = New System.Windows.Forms.ProgressBar
        Me.pbGeneral = New System.Windows.Forms.ProgressBar
        Me.txtWarnings = New System.Windows.Forms.TextBox
        Me.tmRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'rbCateg
        '
        Me.rbCateg.Location = New System.Drawing.Point(12, 12)
        Me.rbCateg.Name = "rbCateg"
        Me.rbCateg.Size = New System.Drawing.Size(110, 22)
        Me.rbCateg.TabIndex = 0
        Me.rbCateg.Text = "Catégories"
        Me.rbCateg.Checked = True
        '
        'rbCaisse
        '
        Me.rbCaisse.Location = New System.Drawing.Point(130, 12)
        Me.rbCaisse.Name = "rbCaisse"
        Me.rbCaisse.Size = New System.Drawing.Size(90, 22)
        Me.rbCaisse.TabIndex = 1
        Me.rbCaisse.Text = "Caisses"
        '
        'chkPartial
        '
        Me.chkPartial.Location = New System.Drawing.Point(230, 12)
        Me.chkPartial.Name = "chkPartial"
        Me.chkPartial.Size = New System.Drawing.Size(120, 22)
        Me.chkPartial.TabIndex = 2
        Me.chkPartial.Text = "Import partiel"
        '
        'chkCheckData
        '
        Me.chkCheckData.Location = New System.Drawing.Point(360, 12)
        Me.chkCheckData.Name = "chkCheckData"
        Me.chkCheckData.Size = New System.Drawing.Size(230, 22)
        Me.chkCheckData.TabIndex = 3
        Me.chkCheckData.Text = "Vérifier les données à l'aperçu"
        '
        'btPreview
        '
        Me.btPreview.Location = New System.Drawing.Point(12, 40)
        Me.btPreview.Name = "btPreview"
        Me.btPreview.Size = New System.Drawing.Size(100, 26)
        Me.btPreview.TabIndex = 4
        Me.btPreview.Text = "Aperçu"
        '
        'btImport
        '
        Me.btImport.Location = New System.Drawing.Point(118, 40)
        Me.btImport.Name = "btImport"
        Me.btImport.Size = New System.Drawing.Size(100, 26)
        Me.btImport.TabIndex = 5
        Me.btImport.Text = "Importer"
        '
        'btStop
        '
        Me.btStop.Location = New System.Drawing.Point(224, 40)
        Me.btStop.Name = "btStop"
        Me.btStop.Size = New System.Drawing.Size(100, 26)
        Me.btStop.TabIndex = 6
        Me.btStop.Text = "Arrêter"
        Me.btStop.Enabled = False
        '
        'btOptions
        '
        Me.btOptions.Location = New System.Drawing.Point(330, 40)
        Me.btOptions.Name = "btOptions"
        Me.btOptions.Size = New System.Drawing.Size(100, 26)
        Me.btOptions.TabIndex = 7
        Me.btOptions.Text = "Options..."
        '
        'btClose
        '
        Me.btClose.Location = New System.Drawing.Point(436, 40)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(100, 26)
        Me.btClose.TabIndex = 8
        Me.btClose.Text = "Fermer"
        '
        'lblDirs
        '
        Me.lblDirs.Location = New System.Drawing.Point(12, 72)
        Me.lblDirs.Name = "lblDirs"
        Me.lblDirs.Size = New System.Drawing.Size(760, 18)
        Me.lblDirs.TabIndex = 9
        '
        'lstFiles
        '
        Me.lstFiles.Location = New System.Drawing.Point(12, 94)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.Size = New System.Drawing.Size(150, 300)
        Me.lstFiles.TabIndex = 10
        Me.lstFiles.SelectionMode = SelectionMode.MultiExtended
        Me.lstFiles.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        '
        'lsvResult
        '
        Me.lsvResult.Location = New System.Drawing.Point(170, 94)
        Me.lsvResult.Name = "lsvResult"
        Me.lsvResult.Size = New System.Drawing.Size(602, 300)
        Me.lsvResult.TabIndex = 11
        Me.lsvResult.View = View.Details
        Me.lsvResult.FullRowSelect = True
        Me.lsvResult.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        '
        'fgResult
        '
        Me.fgResult.Location = New System.Drawing.Point(170, 94)
        Me.fgResult.Name = "fgResult"
        Me.fgResult.Size = New System.Drawing.Size(602, 300)
        Me.fgResult.TabIndex = 12
        Me.fgResult.Visible = False
        Me.fgResult.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        '
        'lblFile
        '
        Me.lblFile.Location = New System.Drawing.Point(12, 400)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(760, 18)
        Me.lblFile.TabIndex = 13
        Me.lblFile.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        '
        'pbFile
        '
        Me.pbFile.Location = New System.Drawing.Point(12, 420)
        Me.pbFile.Name = "pbFile"
        Me.pbFile.Size = New System.Drawing.Size(760, 16)
        Me.pbFile.TabIndex = 14
        Me.pbFile.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        '
        'pbGeneral
        '
        Me.pbGeneral.Location = New System.Drawing.Point(12, 440)
        Me.pbGeneral.Name = "pbGeneral"
        Me.pbGeneral.Size = New System.Drawing.Size(760, 16)
        Me.pbGeneral.TabIndex = 15
        Me.pbGeneral.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        '
        'txtWarnings
        '
        Me.txtWarnings.Location = New System.Drawing.Point(12, 462)
        Me.txtWarnings.Name = "txtWarnings"
        Me.txtWarnings.Size = New System.Drawing.Size(760, 110)
        Me.txtWarnings.TabIndex = 16
        Me.txtWarnings.Multiline = True
        Me.txtWarnings.ScrollBars = ScrollBars.Vertical
        Me.txtWarnings.ReadOnly = True
        Me.txtWarnings.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        '
        'tmRefresh
        '
        Me.tmRefresh.Enabled = True
        Me.tmRefresh.Interval = 1000
        '
        'frmImport
        '
        Me.ClientSize = New System.Drawing.Size(784, 584)
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.rbCateg)
        Me.Controls.Add(Me.rbCaisse)
        Me.Controls.Add(Me.chkPartial)
        Me.Controls.Add(Me.chkCheckData)
        Me.Controls.Add(Me.btPreview)
        Me.Controls.Add(Me.btImport)
        Me.Controls.Add(Me.btStop)
        Me.Controls.Add(Me.btOptions)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.lblDirs)
        Me.Controls.Add(Me.lstFiles)
        Me.Controls.Add(Me.lsvResult)
        Me.Controls.Add(Me.fgResult)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.pbFile)
        Me.Controls.Add(Me.pbGeneral)
        Me.Controls.Add(Me.txtWarnings)
        Me.Name = "frmImport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Importation des données"
        Me.ResumeLayout(False)
    End Sub

End Class
