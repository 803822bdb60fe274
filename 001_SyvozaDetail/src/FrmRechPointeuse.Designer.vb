<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRechPointeuse
    Inherits slBaseGrid.frmBaseRech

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRechPointeuse))
        Me.ucDateSel = New slCommun.ucDateRange()
        Me.chkGroupByVendeur = New System.Windows.Forms.CheckBox()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'elemSel
        '
        Me.elemSel.Location = New System.Drawing.Point(8, 12)
        Me.elemSel.Size = New System.Drawing.Size(405, 20)
        '
        'lblNoResult
        '
        Me.lblNoResult.Location = New System.Drawing.Point(554, 54)
        Me.lblNoResult.Size = New System.Drawing.Size(78, 14)
        '
        'btSearch
        '
        Me.btSearch.Location = New System.Drawing.Point(557, 12)
        Me.btSearch.Size = New System.Drawing.Size(75, 39)
        '
        'gbResult
        '
        Me.gbResult.Location = New System.Drawing.Point(8, 73)
        Me.gbResult.Size = New System.Drawing.Size(624, 295)
        '
        'fgResult
        '
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        Me.fgResult.Size = New System.Drawing.Size(620, 278)
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.chkGroupByVendeur)
        Me.szDialog.Controls.Add(Me.ucDateSel)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        Me.szDialog.Size = New System.Drawing.Size(644, 404)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucDateSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkGroupByVendeur, 0)
        '
        'btClose
        '
        Me.btClose.Location = New System.Drawing.Point(568, 373)
        Me.btClose.Size = New System.Drawing.Size(64, 24)
        '
        'btPrint
        '
        Me.btPrint.Location = New System.Drawing.Point(478, 373)
        Me.btPrint.Size = New System.Drawing.Size(84, 24)
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 404)
        '
        'ucDateSel
        '
        Me.ucDateSel.Location = New System.Drawing.Point(419, 8)
        Me.ucDateSel.Name = "ucDateSel"
        Me.ucDateSel.Size = New System.Drawing.Size(125, 60)
        Me.ucDateSel.TabIndex = 6
        Me.ucDateSel.TitleBold = False
        Me.ucDateSel.TitleText = "&Période:"
        '
        'chkGroupByVendeur
        '
        Me.chkGroupByVendeur.AutoSize = True
        Me.chkGroupByVendeur.Location = New System.Drawing.Point(13, 50)
        Me.chkGroupByVendeur.Name = "chkGroupByVendeur"
        Me.chkGroupByVendeur.Size = New System.Drawing.Size(136, 17)
        Me.chkGroupByVendeur.TabIndex = 7
        Me.chkGroupByVendeur.Text = "Regrouper par vendeur"
        Me.chkGroupByVendeur.UseVisualStyleBackColor = True
        '
        'frmRechPointeuse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(644, 427)
        Me.MinimumSize = New System.Drawing.Size(652, 456)
        Me.Name = "frmRechPointeuse"
        Me.Text = "Informations pointeuse"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ucDateSel As slCommun.ucDateRange
    Friend WithEvents chkGroupByVendeur As System.Windows.Forms.CheckBox

End Class
