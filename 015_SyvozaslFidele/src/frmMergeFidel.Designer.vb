<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMergeFidel
    Inherits Syvoza.slBase.frmBaseDlg

    'REMARQUE : toute procédure est requise par le Concepteur Windows Form
    'Elle doit être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMergeFidel))
        Me.tbFilter = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btFilter = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblMag = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblDateCrea = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblVille = New System.Windows.Forms.Label()
        Me.lblCP = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblAdr = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblCardNum = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblMag2 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblDateCrea2 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblVille2 = New System.Windows.Forms.Label()
        Me.lblCP2 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblAdr2 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblCardNum2 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.btClose = New System.Windows.Forms.Button()
        Me.btMerge = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rbDoublonsNPCP = New System.Windows.Forms.RadioButton()
        Me.rbDoublonsNP = New System.Windows.Forms.RadioButton()
        Me.rbShowAll = New System.Windows.Forms.RadioButton()
        Me.fgFidel = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.fgFidel2 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.fgFidel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgFidel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbFilter
        '
        resources.ApplyResources(Me.tbFilter, "tbFilter")
        Me.tbFilter.Name = "tbFilter"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btFilter
        '
        resources.ApplyResources(Me.btFilter, "btFilter")
        Me.btFilter.Name = "btFilter"
        Me.btFilter.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblMag)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.lblDateCrea)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.lblVille)
        Me.GroupBox1.Controls.Add(Me.lblCP)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.lblAdr)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.lblCardNum)
        Me.GroupBox1.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'lblMag
        '
        resources.ApplyResources(Me.lblMag, "lblMag")
        Me.lblMag.Name = "lblMag"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'lblDateCrea
        '
        resources.ApplyResources(Me.lblDateCrea, "lblDateCrea")
        Me.lblDateCrea.Name = "lblDateCrea"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'lblVille
        '
        resources.ApplyResources(Me.lblVille, "lblVille")
        Me.lblVille.Name = "lblVille"
        '
        'lblCP
        '
        resources.ApplyResources(Me.lblCP, "lblCP")
        Me.lblCP.Name = "lblCP"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'lblAdr
        '
        resources.ApplyResources(Me.lblAdr, "lblAdr")
        Me.lblAdr.Name = "lblAdr"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'lblCardNum
        '
        resources.ApplyResources(Me.lblCardNum, "lblCardNum")
        Me.lblCardNum.Name = "lblCardNum"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblMag2)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.lblDateCrea2)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.lblVille2)
        Me.GroupBox2.Controls.Add(Me.lblCP2)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.lblAdr2)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.lblCardNum2)
        Me.GroupBox2.Controls.Add(Me.Label16)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'lblMag2
        '
        resources.ApplyResources(Me.lblMag2, "lblMag2")
        Me.lblMag2.Name = "lblMag2"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'lblDateCrea2
        '
        resources.ApplyResources(Me.lblDateCrea2, "lblDateCrea2")
        Me.lblDateCrea2.Name = "lblDateCrea2"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'lblVille2
        '
        resources.ApplyResources(Me.lblVille2, "lblVille2")
        Me.lblVille2.Name = "lblVille2"
        '
        'lblCP2
        '
        resources.ApplyResources(Me.lblCP2, "lblCP2")
        Me.lblCP2.Name = "lblCP2"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'lblAdr2
        '
        resources.ApplyResources(Me.lblAdr2, "lblAdr2")
        Me.lblAdr2.Name = "lblAdr2"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'lblCardNum2
        '
        resources.ApplyResources(Me.lblCardNum2, "lblCardNum2")
        Me.lblCardNum2.Name = "lblCardNum2"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btClose, "btClose")
        Me.btClose.Name = "btClose"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'btMerge
        '
        resources.ApplyResources(Me.btMerge, "btMerge")
        Me.btMerge.Name = "btMerge"
        Me.btMerge.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'C1Sizer1
        '
        Me.C1Sizer1.Controls.Add(Me.GroupBox3)
        Me.C1Sizer1.Controls.Add(Me.Label3)
        Me.C1Sizer1.Controls.Add(Me.fgFidel)
        Me.C1Sizer1.Controls.Add(Me.btMerge)
        Me.C1Sizer1.Controls.Add(Me.btClose)
        Me.C1Sizer1.Controls.Add(Me.GroupBox2)
        Me.C1Sizer1.Controls.Add(Me.GroupBox1)
        Me.C1Sizer1.Controls.Add(Me.fgFidel2)
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.GridDefinition = resources.GetString("C1Sizer1.GridDefinition")
        Me.C1Sizer1.Name = "C1Sizer1"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbDoublonsNPCP)
        Me.GroupBox3.Controls.Add(Me.rbDoublonsNP)
        Me.GroupBox3.Controls.Add(Me.rbShowAll)
        Me.GroupBox3.Controls.Add(Me.tbFilter)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.btFilter)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'rbDoublonsNPCP
        '
        resources.ApplyResources(Me.rbDoublonsNPCP, "rbDoublonsNPCP")
        Me.rbDoublonsNPCP.Name = "rbDoublonsNPCP"
        Me.rbDoublonsNPCP.UseVisualStyleBackColor = True
        '
        'rbDoublonsNP
        '
        resources.ApplyResources(Me.rbDoublonsNP, "rbDoublonsNP")
        Me.rbDoublonsNP.Name = "rbDoublonsNP"
        Me.rbDoublonsNP.UseVisualStyleBackColor = True
        '
        'rbShowAll
        '
        resources.ApplyResources(Me.rbShowAll, "rbShowAll")
        Me.rbShowAll.Checked = True
        Me.rbShowAll.Name = "rbShowAll"
        Me.rbShowAll.TabStop = True
        Me.rbShowAll.UseVisualStyleBackColor = True
        '
        'fgFidel
        '
        Me.fgFidel.AllowEditing = False
        Me.fgFidel.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.fgFidel.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgFidel, "fgFidel")
        Me.fgFidel.ExtendLastCol = True
        Me.fgFidel.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.fgFidel.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.fgFidel.Name = "fgFidel"
        Me.fgFidel.Rows.Count = 3
        Me.fgFidel.Rows.DefaultSize = 21
        Me.fgFidel.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgFidel.StyleInfo = resources.GetString("fgFidel.StyleInfo")
        '
        'fgFidel2
        '
        Me.fgFidel2.AllowEditing = False
        Me.fgFidel2.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.fgFidel2.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgFidel2, "fgFidel2")
        Me.fgFidel2.ExtendLastCol = True
        Me.fgFidel2.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.fgFidel2.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.fgFidel2.Name = "fgFidel2"
        Me.fgFidel2.Rows.Count = 3
        Me.fgFidel2.Rows.DefaultSize = 21
        Me.fgFidel2.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgFidel2.StyleInfo = resources.GetString("fgFidel2.StyleInfo")
        '
        'frmMergeFidel
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.C1Sizer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Name = "frmMergeFidel"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.fgFidel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgFidel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbFilter As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btFilter As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblAdr As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblCardNum As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblVille As System.Windows.Forms.Label
    Friend WithEvents lblCP As System.Windows.Forms.Label
    Friend WithEvents lblDateCrea As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblDateCrea2 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblVille2 As System.Windows.Forms.Label
    Friend WithEvents lblCP2 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblAdr2 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lblCardNum2 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents btMerge As System.Windows.Forms.Button
    Friend WithEvents lblMag As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblMag2 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents fgFidel As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgFidel2 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents rbDoublonsNPCP As System.Windows.Forms.RadioButton
    Friend WithEvents rbDoublonsNP As System.Windows.Forms.RadioButton
    Friend WithEvents rbShowAll As System.Windows.Forms.RadioButton

End Class
