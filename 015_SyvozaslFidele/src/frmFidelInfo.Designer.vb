<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFidelInfo
    Inherits slBase.frmBaseDlg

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFidelInfo))
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.btBonsAchat = New System.Windows.Forms.Button()
        Me.btPrintFact = New System.Windows.Forms.Button()
        Me.gbInfosClient = New System.Windows.Forms.GroupBox()
        Me.tbObs = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btDelete = New System.Windows.Forms.Button()
        Me.tbDateCrea = New C1.Win.C1Input.C1TextBox()
        Me.tbMail = New System.Windows.Forms.TextBox()
        Me.tbVille = New System.Windows.Forms.TextBox()
        Me.tbCodePostal = New System.Windows.Forms.TextBox()
        Me.tbAdresse = New System.Windows.Forms.TextBox()
        Me.tbPrenom = New System.Windows.Forms.TextBox()
        Me.tbNom = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btChange = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.gbHistorique = New System.Windows.Forms.GroupBox()
        Me.fgDetail = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.gbRecap = New System.Windows.Forms.GroupBox()
        Me.lblFidDate = New C1.Win.C1Input.C1Label()
        Me.lblInfoFormule = New System.Windows.Forms.Label()
        Me.lblCATotal = New C1.Win.C1Input.C1Label()
        Me.lblCA = New C1.Win.C1Input.C1Label()
        Me.lblTotArticles = New C1.Win.C1Input.C1Label()
        Me.lblArticles = New C1.Win.C1Input.C1Label()
        Me.lblPassageTot = New C1.Win.C1Input.C1Label()
        Me.lblRemiseCourante = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FrmFidelInfoBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        Me.gbInfosClient.SuspendLayout()
        CType(Me.tbDateCrea, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbHistorique.SuspendLayout()
        CType(Me.fgDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbRecap.SuspendLayout()
        CType(Me.lblFidDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblCATotal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblCA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblTotArticles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblArticles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblPassageTot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FrmFidelInfoBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Sizer1
        '
        Me.C1Sizer1.Controls.Add(Me.btBonsAchat)
        Me.C1Sizer1.Controls.Add(Me.btPrintFact)
        Me.C1Sizer1.Controls.Add(Me.gbInfosClient)
        Me.C1Sizer1.Controls.Add(Me.btOK)
        Me.C1Sizer1.Controls.Add(Me.gbHistorique)
        Me.C1Sizer1.Controls.Add(Me.btCancel)
        Me.C1Sizer1.Controls.Add(Me.gbRecap)
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.GridDefinition = resources.GetString("C1Sizer1.GridDefinition")
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.SplitterWidth = 1
        Me.C1Sizer1.TabStop = False
        '
        'btBonsAchat
        '
        resources.ApplyResources(Me.btBonsAchat, "btBonsAchat")
        Me.btBonsAchat.Name = "btBonsAchat"
        Me.btBonsAchat.UseVisualStyleBackColor = True
        '
        'btPrintFact
        '
        resources.ApplyResources(Me.btPrintFact, "btPrintFact")
        Me.btPrintFact.Name = "btPrintFact"
        Me.tTip.SetToolTip(Me.btPrintFact, resources.GetString("btPrintFact.ToolTip"))
        '
        'gbInfosClient
        '
        Me.gbInfosClient.Controls.Add(Me.tbObs)
        Me.gbInfosClient.Controls.Add(Me.Label6)
        Me.gbInfosClient.Controls.Add(Me.btDelete)
        Me.gbInfosClient.Controls.Add(Me.tbDateCrea)
        Me.gbInfosClient.Controls.Add(Me.tbMail)
        Me.gbInfosClient.Controls.Add(Me.tbVille)
        Me.gbInfosClient.Controls.Add(Me.tbCodePostal)
        Me.gbInfosClient.Controls.Add(Me.tbAdresse)
        Me.gbInfosClient.Controls.Add(Me.tbPrenom)
        Me.gbInfosClient.Controls.Add(Me.tbNom)
        Me.gbInfosClient.Controls.Add(Me.Label14)
        Me.gbInfosClient.Controls.Add(Me.Label13)
        Me.gbInfosClient.Controls.Add(Me.Label11)
        Me.gbInfosClient.Controls.Add(Me.Label10)
        Me.gbInfosClient.Controls.Add(Me.Label9)
        Me.gbInfosClient.Controls.Add(Me.Label8)
        Me.gbInfosClient.Controls.Add(Me.Label7)
        Me.gbInfosClient.Controls.Add(Me.btChange)
        Me.gbInfosClient.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.gbInfosClient, "gbInfosClient")
        Me.gbInfosClient.Name = "gbInfosClient"
        Me.gbInfosClient.TabStop = False
        '
        'tbObs
        '
        resources.ApplyResources(Me.tbObs, "tbObs")
        Me.tbObs.Name = "tbObs"
        Me.tbObs.ReadOnly = True
        '
        'Label6
        '
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'btDelete
        '
        resources.ApplyResources(Me.btDelete, "btDelete")
        Me.btDelete.Name = "btDelete"
        '
        'tbDateCrea
        '
        resources.ApplyResources(Me.tbDateCrea, "tbDateCrea")
        Me.tbDateCrea.DataType = GetType(Date)
        Me.tbDateCrea.Name = "tbDateCrea"
        Me.tbDateCrea.ReadOnly = True
        '
        'tbMail
        '
        resources.ApplyResources(Me.tbMail, "tbMail")
        Me.tbMail.Name = "tbMail"
        Me.tbMail.ReadOnly = True
        '
        'tbVille
        '
        resources.ApplyResources(Me.tbVille, "tbVille")
        Me.tbVille.Name = "tbVille"
        Me.tbVille.ReadOnly = True
        '
        'tbCodePostal
        '
        resources.ApplyResources(Me.tbCodePostal, "tbCodePostal")
        Me.tbCodePostal.Name = "tbCodePostal"
        Me.tbCodePostal.ReadOnly = True
        '
        'tbAdresse
        '
        resources.ApplyResources(Me.tbAdresse, "tbAdresse")
        Me.tbAdresse.Name = "tbAdresse"
        Me.tbAdresse.ReadOnly = True
        '
        'tbPrenom
        '
        resources.ApplyResources(Me.tbPrenom, "tbPrenom")
        Me.tbPrenom.Name = "tbPrenom"
        Me.tbPrenom.ReadOnly = True
        '
        'tbNom
        '
        resources.ApplyResources(Me.tbNom, "tbNom")
        Me.tbNom.Name = "tbNom"
        Me.tbNom.ReadOnly = True
        '
        'Label14
        '
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Label13
        '
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'Label11
        '
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label10
        '
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label9
        '
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label8
        '
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label7
        '
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'btChange
        '
        resources.ApplyResources(Me.btChange, "btChange")
        Me.btChange.Name = "btChange"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'gbHistorique
        '
        Me.gbHistorique.Controls.Add(Me.fgDetail)
        Me.gbHistorique.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.gbHistorique, "gbHistorique")
        Me.gbHistorique.Name = "gbHistorique"
        Me.gbHistorique.TabStop = False
        '
        'fgDetail
        '
        Me.fgDetail.AllowEditing = False
        Me.fgDetail.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgDetail, "fgDetail")
        Me.fgDetail.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.fgDetail.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.fgDetail.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.fgDetail.Name = "fgDetail"
        Me.fgDetail.Rows.Count = 2
        Me.fgDetail.Rows.DefaultSize = 20
        Me.fgDetail.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgDetail.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.fgDetail.StyleInfo = resources.GetString("fgDetail.StyleInfo")
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'gbRecap
        '
        Me.gbRecap.Controls.Add(Me.lblFidDate)
        Me.gbRecap.Controls.Add(Me.lblInfoFormule)
        Me.gbRecap.Controls.Add(Me.lblCATotal)
        Me.gbRecap.Controls.Add(Me.lblCA)
        Me.gbRecap.Controls.Add(Me.lblTotArticles)
        Me.gbRecap.Controls.Add(Me.lblArticles)
        Me.gbRecap.Controls.Add(Me.lblPassageTot)
        Me.gbRecap.Controls.Add(Me.lblRemiseCourante)
        Me.gbRecap.Controls.Add(Me.Label5)
        Me.gbRecap.Controls.Add(Me.Label4)
        Me.gbRecap.Controls.Add(Me.Label3)
        Me.gbRecap.Controls.Add(Me.Label2)
        Me.gbRecap.Controls.Add(Me.Label1)
        Me.gbRecap.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.gbRecap, "gbRecap")
        Me.gbRecap.Name = "gbRecap"
        Me.gbRecap.TabStop = False
        '
        'lblFidDate
        '
        Me.lblFidDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblFidDate.DataType = GetType(Date)
        resources.ApplyResources(Me.lblFidDate, "lblFidDate")
        Me.lblFidDate.ForeColor = System.Drawing.Color.Black
        Me.lblFidDate.Name = "lblFidDate"
        '
        'lblInfoFormule
        '
        resources.ApplyResources(Me.lblInfoFormule, "lblInfoFormule")
        Me.lblInfoFormule.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInfoFormule.Name = "lblInfoFormule"
        '
        'lblCATotal
        '
        Me.lblCATotal.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblCATotal.DataType = GetType(Decimal)
        Me.lblCATotal.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblCATotal, "lblCATotal")
        Me.lblCATotal.Name = "lblCATotal"
        '
        'lblCA
        '
        Me.lblCA.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblCA.DataType = GetType(Decimal)
        Me.lblCA.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblCA, "lblCA")
        Me.lblCA.Name = "lblCA"
        '
        'lblTotArticles
        '
        Me.lblTotArticles.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblTotArticles.DataType = GetType(Integer)
        Me.lblTotArticles.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblTotArticles, "lblTotArticles")
        Me.lblTotArticles.Name = "lblTotArticles"
        '
        'lblArticles
        '
        Me.lblArticles.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblArticles.DataType = GetType(Integer)
        Me.lblArticles.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblArticles, "lblArticles")
        Me.lblArticles.Name = "lblArticles"
        '
        'lblPassageTot
        '
        Me.lblPassageTot.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblPassageTot.DataType = GetType(Integer)
        Me.lblPassageTot.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblPassageTot, "lblPassageTot")
        Me.lblPassageTot.Name = "lblPassageTot"
        '
        'lblRemiseCourante
        '
        resources.ApplyResources(Me.lblRemiseCourante, "lblRemiseCourante")
        Me.lblRemiseCourante.ForeColor = System.Drawing.Color.Red
        Me.lblRemiseCourante.Name = "lblRemiseCourante"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Name = "Label1"
        '
        'frmFidelInfo
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.C1Sizer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.Name = "frmFidelInfo"
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        Me.gbInfosClient.ResumeLayout(False)
        Me.gbInfosClient.PerformLayout()
        CType(Me.tbDateCrea, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbHistorique.ResumeLayout(False)
        CType(Me.fgDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbRecap.ResumeLayout(False)
        CType(Me.lblFidDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblCATotal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblCA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblTotArticles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblArticles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblPassageTot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FrmFidelInfoBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents btPrintFact As System.Windows.Forms.Button
    Friend WithEvents gbInfosClient As System.Windows.Forms.GroupBox
    Friend WithEvents tbObs As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btDelete As System.Windows.Forms.Button
    Friend WithEvents tbDateCrea As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbMail As System.Windows.Forms.TextBox
    Friend WithEvents tbVille As System.Windows.Forms.TextBox
    Friend WithEvents tbCodePostal As System.Windows.Forms.TextBox
    Friend WithEvents tbAdresse As System.Windows.Forms.TextBox
    Friend WithEvents tbPrenom As System.Windows.Forms.TextBox
    Friend WithEvents tbNom As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btChange As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents gbHistorique As System.Windows.Forms.GroupBox
    Private WithEvents fgDetail As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents gbRecap As System.Windows.Forms.GroupBox
    Friend WithEvents lblFidDate As C1.Win.C1Input.C1Label
    Friend WithEvents lblInfoFormule As System.Windows.Forms.Label
    Friend WithEvents lblCATotal As C1.Win.C1Input.C1Label
    Friend WithEvents lblCA As C1.Win.C1Input.C1Label
    Friend WithEvents lblTotArticles As C1.Win.C1Input.C1Label
    Friend WithEvents lblArticles As C1.Win.C1Input.C1Label
    Friend WithEvents lblPassageTot As C1.Win.C1Input.C1Label
    Friend WithEvents lblRemiseCourante As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FrmFidelInfoBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents btBonsAchat As System.Windows.Forms.Button
End Class
