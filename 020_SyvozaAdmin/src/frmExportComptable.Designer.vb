<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportComptable
    Inherits Syvoza.slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            _opt.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportComptable))
        Me.fgExport = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkUseMagCode = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tbVTEDedouble = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chkJournauxDedoubles = New System.Windows.Forms.CheckBox()
        Me.tbVTE = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkDeduireDepensesDesEspeces = New System.Windows.Forms.CheckBox()
        Me.chkHideRemiseEspBq = New System.Windows.Forms.CheckBox()
        Me.chkAvoirInCA = New System.Windows.Forms.CheckBox()
        CType(Me.fgExport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'fgExport
        '
        Me.fgExport.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgExport, "fgExport")
        Me.fgExport.AutoClipboard = True
        Me.fgExport.Name = "fgExport"
        Me.fgExport.Rows.Count = 1
        Me.fgExport.Rows.DefaultSize = 17
        Me.fgExport.StyleInfo = resources.GetString("fgExport.StyleInfo")
        Me.fgExport.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Black
        '
        'btOK
        '
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'btCancel
        '
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Name = "btCancel"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.tTip.SetToolTip(Me.Button1, resources.GetString("Button1.ToolTip"))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'chkUseMagCode
        '
        resources.ApplyResources(Me.chkUseMagCode, "chkUseMagCode")
        Me.chkUseMagCode.Name = "chkUseMagCode"
        Me.chkUseMagCode.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.tbVTEDedouble)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.chkJournauxDedoubles)
        Me.GroupBox1.Controls.Add(Me.tbVTE)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.chkDeduireDepensesDesEspeces)
        Me.GroupBox1.Controls.Add(Me.chkHideRemiseEspBq)
        Me.GroupBox1.Controls.Add(Me.chkAvoirInCA)
        Me.GroupBox1.Controls.Add(Me.chkUseMagCode)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'tbVTEDedouble
        '
        resources.ApplyResources(Me.tbVTEDedouble, "tbVTEDedouble")
        Me.tbVTEDedouble.Name = "tbVTEDedouble"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'chkJournauxDedoubles
        '
        resources.ApplyResources(Me.chkJournauxDedoubles, "chkJournauxDedoubles")
        Me.chkJournauxDedoubles.Name = "chkJournauxDedoubles"
        Me.chkJournauxDedoubles.UseVisualStyleBackColor = True
        '
        'tbVTE
        '
        resources.ApplyResources(Me.tbVTE, "tbVTE")
        Me.tbVTE.Name = "tbVTE"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'chkDeduireDepensesDesEspeces
        '
        resources.ApplyResources(Me.chkDeduireDepensesDesEspeces, "chkDeduireDepensesDesEspeces")
        Me.chkDeduireDepensesDesEspeces.Name = "chkDeduireDepensesDesEspeces"
        Me.chkDeduireDepensesDesEspeces.UseVisualStyleBackColor = True
        '
        'chkHideRemiseEspBq
        '
        resources.ApplyResources(Me.chkHideRemiseEspBq, "chkHideRemiseEspBq")
        Me.chkHideRemiseEspBq.Name = "chkHideRemiseEspBq"
        Me.chkHideRemiseEspBq.UseVisualStyleBackColor = True
        '
        'chkAvoirInCA
        '
        resources.ApplyResources(Me.chkAvoirInCA, "chkAvoirInCA")
        Me.chkAvoirInCA.Name = "chkAvoirInCA"
        Me.chkAvoirInCA.UseVisualStyleBackColor = True
        '
        'frmExportComptable
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundColor = System.Drawing.Color.DarkGray
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.fgExport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Name = "frmExportComptable"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        CType(Me.fgExport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fgExport As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkUseMagCode As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkHideRemiseEspBq As System.Windows.Forms.CheckBox
    Friend WithEvents chkAvoirInCA As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeduireDepensesDesEspeces As System.Windows.Forms.CheckBox
    Friend WithEvents tbVTE As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkJournauxDedoubles As System.Windows.Forms.CheckBox
    Friend WithEvents tbVTEDedouble As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
