<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRechRegl
    Inherits Syvoza.slBaseGrid.frmBaseRech

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRechRegl))
        Me.ucDateSel = New Syvoza.slCommun.ucDateRange()
        Me.chkRegl = New System.Windows.Forms.CheckBox()
        Me.chkAllPeriods = New System.Windows.Forms.CheckBox()
        Me.chkNonPointe = New System.Windows.Forms.CheckBox()
        Me.btAddRegl = New System.Windows.Forms.Button()
        Me.btDeleteRegl = New System.Windows.Forms.Button()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'elemSel
        '
        Me.elemSel.Location = New System.Drawing.Point(12, 12)
        Me.elemSel.Size = New System.Drawing.Size(385, 20)
        '
        'lblNoResult
        '
        Me.lblNoResult.Location = New System.Drawing.Point(533, 54)
        Me.lblNoResult.Size = New System.Drawing.Size(87, 14)
        '
        'btSearch
        '
        Me.btSearch.Location = New System.Drawing.Point(536, 12)
        Me.btSearch.Size = New System.Drawing.Size(84, 39)
        '
        'gbResult
        '
        Me.gbResult.Location = New System.Drawing.Point(12, 117)
        Me.gbResult.Size = New System.Drawing.Size(621, 295)
        '
        'fgResult
        '
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        Me.fgResult.Size = New System.Drawing.Size(617, 278)
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Off
        Me.szDialog.Controls.Add(Me.btDeleteRegl)
        Me.szDialog.Controls.Add(Me.btAddRegl)
        Me.szDialog.Controls.Add(Me.chkNonPointe)
        Me.szDialog.Controls.Add(Me.chkAllPeriods)
        Me.szDialog.Controls.Add(Me.chkRegl)
        Me.szDialog.Controls.Add(Me.ucDateSel)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        Me.szDialog.Size = New System.Drawing.Size(644, 446)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucDateSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkRegl, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkAllPeriods, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkNonPointe, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btAddRegl, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btDeleteRegl, 0)
        '
        'btClose
        '
        Me.btClose.Location = New System.Drawing.Point(569, 415)
        Me.btClose.Size = New System.Drawing.Size(64, 23)
        '
        'btPrint
        '
        Me.btPrint.Location = New System.Drawing.Point(475, 415)
        Me.btPrint.Size = New System.Drawing.Size(88, 23)
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 446)
        '
        'ucDateSel
        '
        Me.ucDateSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ucDateSel.Location = New System.Drawing.Point(402, 57)
        Me.ucDateSel.Name = "ucDateSel"
        Me.ucDateSel.Size = New System.Drawing.Size(124, 59)
        Me.ucDateSel.TabIndex = 6
        Me.ucDateSel.TitleBold = False
        Me.ucDateSel.TitleText = "&Période:"
        '
        'chkRegl
        '
        Me.chkRegl.AutoSize = True
        Me.chkRegl.Location = New System.Drawing.Point(402, 33)
        Me.chkRegl.Name = "chkRegl"
        Me.chkRegl.Size = New System.Drawing.Size(111, 17)
        Me.chkRegl.TabIndex = 7
        Me.chkRegl.Text = "Période règlement"
        Me.chkRegl.UseVisualStyleBackColor = True
        '
        'chkAllPeriods
        '
        Me.chkAllPeriods.AutoSize = True
        Me.chkAllPeriods.Location = New System.Drawing.Point(402, 12)
        Me.chkAllPeriods.Name = "chkAllPeriods"
        Me.chkAllPeriods.Size = New System.Drawing.Size(102, 17)
        Me.chkAllPeriods.TabIndex = 8
        Me.chkAllPeriods.Text = "Toutes périodes"
        Me.chkAllPeriods.UseVisualStyleBackColor = True
        '
        'chkNonPointe
        '
        Me.chkNonPointe.AutoSize = True
        Me.chkNonPointe.Location = New System.Drawing.Point(14, 95)
        Me.chkNonPointe.Name = "chkNonPointe"
        Me.chkNonPointe.Size = New System.Drawing.Size(248, 17)
        Me.chkNonPointe.TabIndex = 9
        Me.chkNonPointe.Text = "Afficher uniquement les règlements non pointés"
        Me.chkNonPointe.UseVisualStyleBackColor = True
        '
        'btAddRegl
        '
        Me.btAddRegl.Location = New System.Drawing.Point(14, 415)
        Me.btAddRegl.Name = "btAddRegl"
        Me.btAddRegl.Size = New System.Drawing.Size(75, 23)
        Me.btAddRegl.TabIndex = 10
        Me.btAddRegl.Text = "Ajouter ..."
        Me.btAddRegl.UseVisualStyleBackColor = True
        '
        'btDeleteRegl
        '
        Me.btDeleteRegl.Location = New System.Drawing.Point(95, 415)
        Me.btDeleteRegl.Name = "btDeleteRegl"
        Me.btDeleteRegl.Size = New System.Drawing.Size(75, 23)
        Me.btDeleteRegl.TabIndex = 11
        Me.btDeleteRegl.Text = "Effacer"
        Me.btDeleteRegl.UseVisualStyleBackColor = True
        '
        'frmRechRegl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(644, 469)
        Me.ElemSelectorType = Syvoza.slBase.FilterTableType.slReglement
        Me.Name = "frmRechRegl"
        Me.Text = "Recherche règlements"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents ucDateSel As Syvoza.slCommun.ucDateRange
    Friend WithEvents chkRegl As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllPeriods As System.Windows.Forms.CheckBox
    Friend WithEvents chkNonPointe As System.Windows.Forms.CheckBox
    Friend WithEvents btAddRegl As System.Windows.Forms.Button
    Friend WithEvents btDeleteRegl As System.Windows.Forms.Button

End Class
