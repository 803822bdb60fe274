<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucProdFilterQuick
#Region " Windows Form Designer generated code "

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucProdFilterQuick))
        Me.lblFourn = New System.Windows.Forms.Label()
        Me.tbFourn = New System.Windows.Forms.TextBox()
        Me.btSelFourn = New System.Windows.Forms.Button()
        Me.btDelFourn = New System.Windows.Forms.Button()
        Me.btDeleteCat = New System.Windows.Forms.Button()
        Me.btSelCat = New System.Windows.Forms.Button()
        Me.tbCat = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbMod = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btSelMod = New System.Windows.Forms.Button()
        Me.btDelSCat = New System.Windows.Forms.Button()
        Me.btSelSCat = New System.Windows.Forms.Button()
        Me.tbSCat = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btDelCrit = New System.Windows.Forms.Button()
        Me.btSelCrit = New System.Windows.Forms.Button()
        Me.tbCrit = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btDelMod = New System.Windows.Forms.Button()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        Me.gbFiltre.SuspendLayout()
        CType(Me.tbCodeBarre, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbObs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tt
        '
        Me.tt.IsBalloon = True
        Me.tt.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.tt.ToolTipTitle = "Filtrage des produits"
        '
        'C1Sizer1
        '
        Me.C1Sizer1.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        Me.C1Sizer1.Controls.Add(Me.btDelMod)
        Me.C1Sizer1.Controls.Add(Me.btDelCrit)
        Me.C1Sizer1.Controls.Add(Me.btSelCrit)
        Me.C1Sizer1.Controls.Add(Me.tbCrit)
        Me.C1Sizer1.Controls.Add(Me.Label4)
        Me.C1Sizer1.Controls.Add(Me.btDelSCat)
        Me.C1Sizer1.Controls.Add(Me.btSelSCat)
        Me.C1Sizer1.Controls.Add(Me.tbSCat)
        Me.C1Sizer1.Controls.Add(Me.Label3)
        Me.C1Sizer1.Controls.Add(Me.btSelMod)
        Me.C1Sizer1.Controls.Add(Me.tbMod)
        Me.C1Sizer1.Controls.Add(Me.Label2)
        Me.C1Sizer1.Controls.Add(Me.btDeleteCat)
        Me.C1Sizer1.Controls.Add(Me.btSelCat)
        Me.C1Sizer1.Controls.Add(Me.tbCat)
        Me.C1Sizer1.Controls.Add(Me.Label1)
        Me.C1Sizer1.Controls.Add(Me.btDelFourn)
        Me.C1Sizer1.Controls.Add(Me.btSelFourn)
        Me.C1Sizer1.Controls.Add(Me.tbFourn)
        Me.C1Sizer1.Controls.Add(Me.lblFourn)
        Me.C1Sizer1.GridDefinition = resources.GetString("C1Sizer1.GridDefinition")
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.SplitterWidth = 2
        Me.C1Sizer1.Controls.SetChildIndex(Me.tbObs, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblObs, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblDesignWarning, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.tbCodeBarre, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCodeBarre, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblFourn, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.tbFourn, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.btSelFourn, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.btDelFourn, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.Label1, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.tbCat, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.btSelCat, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.btDeleteCat, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.Label2, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.tbMod, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.btSelMod, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.Label3, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.tbSCat, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.btSelSCat, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.btDelSCat, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.Label4, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.tbCrit, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.btSelCrit, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.btDelCrit, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.btDelMod, 0)
        '
        'lblCodeBarre
        '
        resources.ApplyResources(Me.lblCodeBarre, "lblCodeBarre")
        '
        'tbCodeBarre
        '
        Me.tbCodeBarre.ErrorInfo.BeepOnError = CBool(resources.GetObject("tbCodeBarre.ErrorInfo.BeepOnError"))
        Me.tbCodeBarre.ErrorInfo.ErrorMessage = resources.GetString("tbCodeBarre.ErrorInfo.ErrorMessage")
        Me.tbCodeBarre.ErrorInfo.ErrorMessageCaption = resources.GetString("tbCodeBarre.ErrorInfo.ErrorMessageCaption")
        resources.ApplyResources(Me.tbCodeBarre, "tbCodeBarre")
        Me.tt.SetToolTip(Me.tbCodeBarre, resources.GetString("tbCodeBarre.ToolTip"))
        '
        'lblDesignWarning
        '
        resources.ApplyResources(Me.lblDesignWarning, "lblDesignWarning")
        '
        'lblObs
        '
        resources.ApplyResources(Me.lblObs, "lblObs")
        '
        'tbObs
        '
        Me.tbObs.ErrorInfo.BeepOnError = CBool(resources.GetObject("tbObs.ErrorInfo.BeepOnError"))
        Me.tbObs.ErrorInfo.ErrorMessage = resources.GetString("tbObs.ErrorInfo.ErrorMessage")
        Me.tbObs.ErrorInfo.ErrorMessageCaption = resources.GetString("tbObs.ErrorInfo.ErrorMessageCaption")
        resources.ApplyResources(Me.tbObs, "tbObs")
        '
        'lblFourn
        '
        Me.lblFourn.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblFourn, "lblFourn")
        Me.lblFourn.Name = "lblFourn"
        '
        'tbFourn
        '
        resources.ApplyResources(Me.tbFourn, "tbFourn")
        Me.tbFourn.Name = "tbFourn"
        Me.tbFourn.ReadOnly = True
        '
        'btSelFourn
        '
        Me.btSelFourn.Image = My.Resources.find
        resources.ApplyResources(Me.btSelFourn, "btSelFourn")
        Me.btSelFourn.Name = "btSelFourn"
        Me.tt.SetToolTip(Me.btSelFourn, resources.GetString("btSelFourn.ToolTip"))
        Me.btSelFourn.UseVisualStyleBackColor = True
        '
        'btDelFourn
        '
        Me.btDelFourn.Image = My.Resources.delete
        resources.ApplyResources(Me.btDelFourn, "btDelFourn")
        Me.btDelFourn.Name = "btDelFourn"
        Me.tt.SetToolTip(Me.btDelFourn, resources.GetString("btDelFourn.ToolTip"))
        Me.btDelFourn.UseVisualStyleBackColor = True
        '
        'btDeleteCat
        '
        Me.btDeleteCat.Image = My.Resources.delete
        resources.ApplyResources(Me.btDeleteCat, "btDeleteCat")
        Me.btDeleteCat.Name = "btDeleteCat"
        Me.tt.SetToolTip(Me.btDeleteCat, resources.GetString("btDeleteCat.ToolTip"))
        Me.btDeleteCat.UseVisualStyleBackColor = True
        '
        'btSelCat
        '
        Me.btSelCat.Image = My.Resources.find
        resources.ApplyResources(Me.btSelCat, "btSelCat")
        Me.btSelCat.Name = "btSelCat"
        Me.tt.SetToolTip(Me.btSelCat, resources.GetString("btSelCat.ToolTip"))
        Me.btSelCat.UseVisualStyleBackColor = True
        '
        'tbCat
        '
        resources.ApplyResources(Me.tbCat, "tbCat")
        Me.tbCat.Name = "tbCat"
        Me.tbCat.ReadOnly = True
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'tbMod
        '
        resources.ApplyResources(Me.tbMod, "tbMod")
        Me.tbMod.Name = "tbMod"
        Me.tt.SetToolTip(Me.tbMod, resources.GetString("tbMod.ToolTip"))
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'btSelMod
        '
        Me.btSelMod.Image = My.Resources.find
        resources.ApplyResources(Me.btSelMod, "btSelMod")
        Me.btSelMod.Name = "btSelMod"
        Me.tt.SetToolTip(Me.btSelMod, resources.GetString("btSelMod.ToolTip"))
        Me.btSelMod.UseVisualStyleBackColor = True
        '
        'btDelSCat
        '
        Me.btDelSCat.Image = My.Resources.delete
        resources.ApplyResources(Me.btDelSCat, "btDelSCat")
        Me.btDelSCat.Name = "btDelSCat"
        Me.tt.SetToolTip(Me.btDelSCat, resources.GetString("btDelSCat.ToolTip"))
        Me.btDelSCat.UseVisualStyleBackColor = True
        '
        'btSelSCat
        '
        Me.btSelSCat.Image = My.Resources.find
        resources.ApplyResources(Me.btSelSCat, "btSelSCat")
        Me.btSelSCat.Name = "btSelSCat"
        Me.tt.SetToolTip(Me.btSelSCat, resources.GetString("btSelSCat.ToolTip"))
        Me.btSelSCat.UseVisualStyleBackColor = True
        '
        'tbSCat
        '
        resources.ApplyResources(Me.tbSCat, "tbSCat")
        Me.tbSCat.Name = "tbSCat"
        Me.tbSCat.ReadOnly = True
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'btDelCrit
        '
        Me.btDelCrit.Image = My.Resources.delete
        resources.ApplyResources(Me.btDelCrit, "btDelCrit")
        Me.btDelCrit.Name = "btDelCrit"
        Me.tt.SetToolTip(Me.btDelCrit, resources.GetString("btDelCrit.ToolTip"))
        Me.btDelCrit.UseVisualStyleBackColor = True
        '
        'btSelCrit
        '
        Me.btSelCrit.Image = My.Resources.find
        resources.ApplyResources(Me.btSelCrit, "btSelCrit")
        Me.btSelCrit.Name = "btSelCrit"
        Me.tt.SetToolTip(Me.btSelCrit, resources.GetString("btSelCrit.ToolTip"))
        Me.btSelCrit.UseVisualStyleBackColor = True
        '
        'tbCrit
        '
        resources.ApplyResources(Me.tbCrit, "tbCrit")
        Me.tbCrit.Name = "tbCrit"
        Me.tbCrit.ReadOnly = True
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'btDelMod
        '
        Me.btDelMod.Image = My.Resources.delete
        resources.ApplyResources(Me.btDelMod, "btDelMod")
        Me.btDelMod.Name = "btDelMod"
        Me.tt.SetToolTip(Me.btDelMod, resources.GetString("btDelMod.ToolTip"))
        Me.btDelMod.UseVisualStyleBackColor = True
        '
        'ucProdFilterQuick
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "ucProdFilterQuick"
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        Me.C1Sizer1.PerformLayout()
        Me.gbFiltre.ResumeLayout(False)
        CType(Me.tbCodeBarre, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbObs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btSelFourn As System.Windows.Forms.Button
    Friend WithEvents tbFourn As System.Windows.Forms.TextBox
    Friend WithEvents lblFourn As System.Windows.Forms.Label
    Friend WithEvents btDelFourn As System.Windows.Forms.Button
    Friend WithEvents btDeleteCat As System.Windows.Forms.Button
    Friend WithEvents btSelCat As System.Windows.Forms.Button
    Friend WithEvents tbCat As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbMod As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btSelMod As System.Windows.Forms.Button
    Friend WithEvents btDelSCat As System.Windows.Forms.Button
    Friend WithEvents btSelSCat As System.Windows.Forms.Button
    Friend WithEvents tbSCat As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btDelCrit As System.Windows.Forms.Button
    Friend WithEvents btSelCrit As System.Windows.Forms.Button
    Friend WithEvents tbCrit As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btDelMod As Button
#End Region

End Class
