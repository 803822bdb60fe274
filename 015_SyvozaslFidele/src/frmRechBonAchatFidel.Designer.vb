<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRechBonAchatFidel
    Inherits slBaseGrid.frmBaseRech

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRechBonAchatFidel))
        Me.chkShowExpired = New System.Windows.Forms.CheckBox()
        Me.chkShowUsed = New System.Windows.Forms.CheckBox()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btEnterCode = New System.Windows.Forms.Button()
        Me.UcDateCrea = New Syvoza.slCommun.ucDateRange()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.tbLabel = New System.Windows.Forms.TextBox()
        Me.tbExpiration = New C1.Win.C1Input.C1NumericEdit()
        Me.pnlRecherche = New System.Windows.Forms.Panel()
        Me.chkDebut = New System.Windows.Forms.CheckBox()
        Me.UcDateDebut = New Syvoza.slCommun.ucDateRange()
        Me.chkCreation = New System.Windows.Forms.CheckBox()
        Me.chkExpiration = New System.Windows.Forms.CheckBox()
        Me.btSendSMS = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblTotal4 = New System.Windows.Forms.Label()
        Me.lblTotal1 = New System.Windows.Forms.Label()
        Me.lblTotal3 = New System.Windows.Forms.Label()
        Me.lblTotal2 = New System.Windows.Forms.Label()
        Me.chkFilterMag = New System.Windows.Forms.CheckBox()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbExpiration, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRecherche.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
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
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.chkFilterMag)
        Me.szDialog.Controls.Add(Me.GroupBox1)
        Me.szDialog.Controls.Add(Me.btSendSMS)
        Me.szDialog.Controls.Add(Me.pnlRecherche)
        Me.szDialog.Controls.Add(Me.btEnterCode)
        Me.szDialog.Controls.Add(Me.btOK)
        Me.szDialog.Controls.Add(Me.chkShowUsed)
        Me.szDialog.Controls.Add(Me.chkShowExpired)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.chkShowExpired, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkShowUsed, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btOK, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btEnterCode, 0)
        Me.szDialog.Controls.SetChildIndex(Me.pnlRecherche, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSendSMS, 0)
        Me.szDialog.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkFilterMag, 0)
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
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 506)
        Me.C1StatusBar1.Size = New System.Drawing.Size(727, 23)
        '
        'chkShowExpired
        '
        resources.ApplyResources(Me.chkShowExpired, "chkShowExpired")
        Me.chkShowExpired.Name = "chkShowExpired"
        Me.chkShowExpired.UseVisualStyleBackColor = True
        '
        'chkShowUsed
        '
        resources.ApplyResources(Me.chkShowUsed, "chkShowUsed")
        Me.chkShowUsed.Name = "chkShowUsed"
        Me.chkShowUsed.UseVisualStyleBackColor = True
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'btEnterCode
        '
        Me.btEnterCode.DialogResult = System.Windows.Forms.DialogResult.Retry
        resources.ApplyResources(Me.btEnterCode, "btEnterCode")
        Me.btEnterCode.Name = "btEnterCode"
        Me.tTip.SetToolTip(Me.btEnterCode, resources.GetString("btEnterCode.ToolTip"))
        Me.btEnterCode.UseVisualStyleBackColor = True
        '
        'UcDateCrea
        '
        Me.UcDateCrea.IsReadOnly = False
        Me.UcDateCrea.IsValid = True
        resources.ApplyResources(Me.UcDateCrea, "UcDateCrea")
        Me.UcDateCrea.Name = "UcDateCrea"
        Me.UcDateCrea.TitleBold = False
        Me.UcDateCrea.TitleText = ""
        '
        'lblLabel
        '
        resources.ApplyResources(Me.lblLabel, "lblLabel")
        Me.lblLabel.Name = "lblLabel"
        '
        'tbLabel
        '
        resources.ApplyResources(Me.tbLabel, "tbLabel")
        Me.tbLabel.Name = "tbLabel"
        '
        'tbExpiration
        '
        Me.tbExpiration.AutoOpen = False
        resources.ApplyResources(Me.tbExpiration, "tbExpiration")
        Me.tbExpiration.Calculator.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.tbExpiration.Calculator.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
        Me.tbExpiration.Calculator.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
        Me.tbExpiration.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.tbExpiration.Name = "tbExpiration"
        Me.tbExpiration.PostValidation.Inherit = CType(resources.GetObject("tbExpiration.PostValidation.Inherit"), C1.Win.C1Input.PostValidationInheritFlags)
        Me.tbExpiration.PostValidation.Intervals.AddRange(New C1.Win.C1Input.ValueInterval() {CType(resources.GetObject("tbExpiration.PostValidation.Intervals"), C1.Win.C1Input.ValueInterval)})
        '
        'pnlRecherche
        '
        Me.pnlRecherche.Controls.Add(Me.chkDebut)
        Me.pnlRecherche.Controls.Add(Me.UcDateDebut)
        Me.pnlRecherche.Controls.Add(Me.chkCreation)
        Me.pnlRecherche.Controls.Add(Me.chkExpiration)
        Me.pnlRecherche.Controls.Add(Me.tbLabel)
        Me.pnlRecherche.Controls.Add(Me.tbExpiration)
        Me.pnlRecherche.Controls.Add(Me.lblLabel)
        Me.pnlRecherche.Controls.Add(Me.UcDateCrea)
        resources.ApplyResources(Me.pnlRecherche, "pnlRecherche")
        Me.pnlRecherche.Name = "pnlRecherche"
        '
        'chkDebut
        '
        resources.ApplyResources(Me.chkDebut, "chkDebut")
        Me.chkDebut.Name = "chkDebut"
        Me.chkDebut.UseVisualStyleBackColor = True
        '
        'UcDateDebut
        '
        Me.UcDateDebut.IsReadOnly = False
        Me.UcDateDebut.IsValid = True
        resources.ApplyResources(Me.UcDateDebut, "UcDateDebut")
        Me.UcDateDebut.Name = "UcDateDebut"
        Me.UcDateDebut.TitleBold = False
        Me.UcDateDebut.TitleText = ""
        '
        'chkCreation
        '
        resources.ApplyResources(Me.chkCreation, "chkCreation")
        Me.chkCreation.Name = "chkCreation"
        Me.chkCreation.UseVisualStyleBackColor = True
        '
        'chkExpiration
        '
        resources.ApplyResources(Me.chkExpiration, "chkExpiration")
        Me.chkExpiration.Name = "chkExpiration"
        Me.chkExpiration.UseVisualStyleBackColor = True
        '
        'btSendSMS
        '
        Me.btSendSMS.DialogResult = System.Windows.Forms.DialogResult.Retry
        resources.ApplyResources(Me.btSendSMS, "btSendSMS")
        Me.btSendSMS.Name = "btSendSMS"
        Me.tTip.SetToolTip(Me.btSendSMS, resources.GetString("btSendSMS.ToolTip"))
        Me.btSendSMS.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel1)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.lblTotal4, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTotal1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTotal3, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTotal2, 0, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'lblTotal4
        '
        resources.ApplyResources(Me.lblTotal4, "lblTotal4")
        Me.lblTotal4.Name = "lblTotal4"
        '
        'lblTotal1
        '
        resources.ApplyResources(Me.lblTotal1, "lblTotal1")
        Me.lblTotal1.Name = "lblTotal1"
        '
        'lblTotal3
        '
        resources.ApplyResources(Me.lblTotal3, "lblTotal3")
        Me.lblTotal3.Name = "lblTotal3"
        '
        'lblTotal2
        '
        resources.ApplyResources(Me.lblTotal2, "lblTotal2")
        Me.lblTotal2.Name = "lblTotal2"
        '
        'chkFilterMag
        '
        resources.ApplyResources(Me.chkFilterMag, "chkFilterMag")
        Me.chkFilterMag.Name = "chkFilterMag"
        Me.chkFilterMag.UseVisualStyleBackColor = True
        '
        'frmRechBonAchatFidel
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "frmRechBonAchatFidel"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbExpiration, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRecherche.ResumeLayout(False)
        Me.pnlRecherche.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkShowUsed As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowExpired As System.Windows.Forms.CheckBox
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btEnterCode As System.Windows.Forms.Button
    Friend WithEvents tbLabel As System.Windows.Forms.TextBox
    Friend WithEvents lblLabel As System.Windows.Forms.Label
    Friend WithEvents UcDateCrea As slCommun.ucDateRange
    Friend WithEvents tbExpiration As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents pnlRecherche As System.Windows.Forms.Panel
    Friend WithEvents btSendSMS As System.Windows.Forms.Button
    Friend WithEvents chkCreation As System.Windows.Forms.CheckBox
    Friend WithEvents chkExpiration As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblTotal1 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblTotal4 As System.Windows.Forms.Label
    Friend WithEvents lblTotal3 As System.Windows.Forms.Label
    Friend WithEvents lblTotal2 As System.Windows.Forms.Label
    Friend WithEvents chkDebut As System.Windows.Forms.CheckBox
    Friend WithEvents UcDateDebut As slCommun.ucDateRange
    Friend WithEvents chkFilterMag As System.Windows.Forms.CheckBox
End Class
