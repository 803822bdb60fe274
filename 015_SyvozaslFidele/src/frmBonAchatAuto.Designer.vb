<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBonAchatAuto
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBonAchatAuto))
        Me.UcDateOffre = New Syvoza.slCommun.ucDateRange()
        Me.UcDateValidite = New Syvoza.slCommun.ucDateRange()
        Me.elemSel = New Syvoza.slCommun.ucMagSel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btClose = New System.Windows.Forms.Button()
        Me.btImport = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbLabel = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'UcDateOffre
        '
        Me.UcDateOffre.IsReadOnly = False
        Me.UcDateOffre.IsValid = True
        resources.ApplyResources(Me.UcDateOffre, "UcDateOffre")
        Me.UcDateOffre.Name = "UcDateOffre"
        Me.UcDateOffre.TitleBold = False
        Me.UcDateOffre.TitleText = "Période d'achat de l'article"
        '
        'UcDateValidite
        '
        Me.UcDateValidite.IsReadOnly = False
        Me.UcDateValidite.IsValid = True
        resources.ApplyResources(Me.UcDateValidite, "UcDateValidite")
        Me.UcDateValidite.Name = "UcDateValidite"
        Me.UcDateValidite.TitleBold = False
        Me.UcDateValidite.TitleText = "Période de validité du bon"
        '
        'elemSel
        '
        Me.elemSel.LabelVisibility = True
        resources.ApplyResources(Me.elemSel, "elemSel")
        Me.elemSel.MonoSelectionId = 0
        Me.elemSel.Name = "elemSel"
        Me.elemSel.SingleSelection = False
        Me.elemSel.Title = "Magasins:"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btClose, "btClose")
        Me.btClose.Name = "btClose"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'btImport
        '
        resources.ApplyResources(Me.btImport, "btImport")
        Me.btImport.Name = "btImport"
        Me.tTip.SetToolTip(Me.btImport, resources.GetString("btImport.ToolTip"))
        Me.btImport.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'tbLabel
        '
        resources.ApplyResources(Me.tbLabel, "tbLabel")
        Me.tbLabel.Name = "tbLabel"
        '
        'frmBonAchatAuto
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tbLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btImport)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.elemSel)
        Me.Controls.Add(Me.UcDateValidite)
        Me.Controls.Add(Me.UcDateOffre)
        Me.Name = "frmBonAchatAuto"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UcDateOffre As Syvoza.slCommun.ucDateRange
    Friend WithEvents UcDateValidite As Syvoza.slCommun.ucDateRange
    Friend WithEvents elemSel As Syvoza.slCommun.ucMagSel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents btImport As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbLabel As System.Windows.Forms.TextBox
End Class
