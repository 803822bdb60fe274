<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBCClientAvailabilityOpt
    Inherits Syvoza.slBase.frmBaseDlg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBCClientAvailabilityOpt))
        Me.chkCumulLivr = New System.Windows.Forms.CheckBox()
        Me.chkIncludeStockCom = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkOnlyChecked = New System.Windows.Forms.CheckBox()
        Me.UcDateRange1 = New Syvoza.slCommun.ucDateRange()
        Me.SuspendLayout()
        '
        'chkCumulLivr
        '
        Me.chkCumulLivr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkCumulLivr.Location = New System.Drawing.Point(32, 43)
        Me.chkCumulLivr.Name = "chkCumulLivr"
        Me.chkCumulLivr.Size = New System.Drawing.Size(220, 16)
        Me.chkCumulLivr.TabIndex = 101
        Me.chkCumulLivr.Text = "Cumul pour le calcul des bons livrables"
        '
        'chkIncludeStockCom
        '
        Me.chkIncludeStockCom.AutoSize = True
        Me.chkIncludeStockCom.Location = New System.Drawing.Point(32, 165)
        Me.chkIncludeStockCom.Name = "chkIncludeStockCom"
        Me.chkIncludeStockCom.Size = New System.Drawing.Size(149, 17)
        Me.chkIncludeStockCom.TabIndex = 102
        Me.chkIncludeStockCom.Text = "Inclure les stocks livrables"
        Me.chkIncludeStockCom.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(373, 31)
        Me.Label1.TabIndex = 103
        Me.Label1.Text = "Par défaut, la grille est classée selon la priorité des bons, puis l'ordre de pri" &
    "orité des clients, puis la date." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btCancel.Location = New System.Drawing.Point(224, 207)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 23)
        Me.btCancel.TabIndex = 105
        Me.btCancel.Text = "&Annuler"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btOK.Location = New System.Drawing.Point(307, 207)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(75, 23)
        Me.btOK.TabIndex = 104
        Me.btOK.Text = "&Ok"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(29, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(365, 64)
        Me.Label2.TabIndex = 106
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'chkOnlyChecked
        '
        Me.chkOnlyChecked.AutoSize = True
        Me.chkOnlyChecked.Enabled = False
        Me.chkOnlyChecked.Location = New System.Drawing.Point(75, 124)
        Me.chkOnlyChecked.Name = "chkOnlyChecked"
        Me.chkOnlyChecked.Size = New System.Drawing.Size(163, 17)
        Me.chkOnlyChecked.TabIndex = 107
        Me.chkOnlyChecked.Text = "Uniquement les bons cochés"
        Me.tTip.SetToolTip(Me.chkOnlyChecked, "Ne prend en compte que les bons cochés pour le calcul du cumul")
        Me.chkOnlyChecked.UseVisualStyleBackColor = True
        '
        'UcDateRange1
        '
        Me.UcDateRange1.Enabled = False
        Me.UcDateRange1.Location = New System.Drawing.Point(186, 136)
        Me.UcDateRange1.Name = "UcDateRange1"
        Me.UcDateRange1.Size = New System.Drawing.Size(124, 60)
        Me.UcDateRange1.TabIndex = 108
        Me.UcDateRange1.TitleBold = False
        Me.UcDateRange1.TitleText = ""
        '
        'frmBCClientAvailabilityOpt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(394, 242)
        Me.Controls.Add(Me.UcDateRange1)
        Me.Controls.Add(Me.chkOnlyChecked)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkIncludeStockCom)
        Me.Controls.Add(Me.chkCumulLivr)
        Me.Name = "frmBCClientAvailabilityOpt"
        Me.Text = "Disponiblité des stocks"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents chkCumulLivr As CheckBox
    Friend WithEvents chkIncludeStockCom As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents btCancel As Button
    Friend WithEvents btOK As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents chkOnlyChecked As CheckBox
    Friend WithEvents UcDateRange1 As Syvoza.slCommun.ucDateRange
End Class
