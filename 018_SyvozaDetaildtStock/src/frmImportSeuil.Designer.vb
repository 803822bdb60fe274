<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportSeuil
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
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.gbSelectionDesSeuils = New System.Windows.Forms.GroupBox()
        Me.rbSeuil3 = New System.Windows.Forms.RadioButton()
        Me.rbSeuil2 = New System.Windows.Forms.RadioButton()
        Me.rbSeuil1 = New System.Windows.Forms.RadioButton()
        Me.elemSel = New Syvoza.slCommun.ucBaseElemSel()
        Me.UcFileSelector1 = New Syvoza.slTools.ucFileSelector()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.gbSelectionDesSeuils.SuspendLayout()
        Me.SuspendLayout()
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btCancel.Location = New System.Drawing.Point(335, 170)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 23)
        Me.btCancel.TabIndex = 9
        Me.btCancel.Text = "Annuler"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btOK.Location = New System.Drawing.Point(254, 170)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(75, 23)
        Me.btOK.TabIndex = 8
        Me.btOK.Text = "&Valider"
        '
        'gbSelectionDesSeuils
        '
        Me.gbSelectionDesSeuils.Controls.Add(Me.rbSeuil3)
        Me.gbSelectionDesSeuils.Controls.Add(Me.rbSeuil2)
        Me.gbSelectionDesSeuils.Controls.Add(Me.rbSeuil1)
        Me.gbSelectionDesSeuils.Location = New System.Drawing.Point(12, 12)
        Me.gbSelectionDesSeuils.Name = "gbSelectionDesSeuils"
        Me.gbSelectionDesSeuils.Size = New System.Drawing.Size(201, 55)
        Me.gbSelectionDesSeuils.TabIndex = 7
        Me.gbSelectionDesSeuils.TabStop = False
        Me.gbSelectionDesSeuils.Text = "Sélection du seuil"
        '
        'rbSeuil3
        '
        Me.rbSeuil3.AutoSize = True
        Me.rbSeuil3.Location = New System.Drawing.Point(138, 20)
        Me.rbSeuil3.Name = "rbSeuil3"
        Me.rbSeuil3.Size = New System.Drawing.Size(57, 17)
        Me.rbSeuil3.TabIndex = 2
        Me.rbSeuil3.TabStop = True
        Me.rbSeuil3.Text = "Seuil 3"
        Me.rbSeuil3.UseVisualStyleBackColor = True
        '
        'rbSeuil2
        '
        Me.rbSeuil2.AutoSize = True
        Me.rbSeuil2.Location = New System.Drawing.Point(72, 20)
        Me.rbSeuil2.Name = "rbSeuil2"
        Me.rbSeuil2.Size = New System.Drawing.Size(57, 17)
        Me.rbSeuil2.TabIndex = 1
        Me.rbSeuil2.TabStop = True
        Me.rbSeuil2.Text = "Seuil 2"
        Me.rbSeuil2.UseVisualStyleBackColor = True
        '
        'rbSeuil1
        '
        Me.rbSeuil1.AutoSize = True
        Me.rbSeuil1.Location = New System.Drawing.Point(7, 20)
        Me.rbSeuil1.Name = "rbSeuil1"
        Me.rbSeuil1.Size = New System.Drawing.Size(57, 17)
        Me.rbSeuil1.TabIndex = 0
        Me.rbSeuil1.TabStop = True
        Me.rbSeuil1.Text = "Seuil 1"
        Me.rbSeuil1.UseVisualStyleBackColor = True
        '
        'elemSel
        '
        Me.elemSel.LabelVisibility = True
        Me.elemSel.Location = New System.Drawing.Point(12, 73)
        Me.elemSel.MonoSelectionId = 0
        Me.elemSel.Name = "elemSel"
        Me.elemSel.SingleSelection = False
        Me.elemSel.Size = New System.Drawing.Size(398, 20)
        Me.elemSel.TabIndex = 10
        Me.elemSel.Title = "Magasin:"
        '
        'UcFileSelector1
        '
        Me.UcFileSelector1.CustomFilter = Nothing
        Me.UcFileSelector1.FileName = ""
        Me.UcFileSelector1.FileSelectionType = Syvoza.slTools.ucFileSelector.TypeRecherche.FileOpen
        Me.UcFileSelector1.Filter = Syvoza.slTools.ucFileSelector.FilterType.All
        Me.UcFileSelector1.InitialDir = Syvoza.slTools.ucFileSelector.RepertoirInitial.None
        Me.UcFileSelector1.IsOptional = False
        Me.UcFileSelector1.Location = New System.Drawing.Point(12, 100)
        Me.UcFileSelector1.LongDesc = "Fichier de codes:"
        Me.UcFileSelector1.Margin = New System.Windows.Forms.Padding(2)
        Me.UcFileSelector1.MinimumSize = New System.Drawing.Size(350, 22)
        Me.UcFileSelector1.Name = "UcFileSelector1"
        Me.UcFileSelector1.ShortDesc = ""
        Me.UcFileSelector1.Size = New System.Drawing.Size(402, 22)
        Me.UcFileSelector1.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 128)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(332, 26)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Le fichier contient un code et une quantité par ligne, separés par un ;" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "La pre" & _
            "miere ligne contient des données" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'frmImportSeuil
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(418, 205)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.UcFileSelector1)
        Me.Controls.Add(Me.elemSel)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.gbSelectionDesSeuils)
        Me.Name = "frmImportSeuil"
        Me.Text = "Import des seuils"
        Me.gbSelectionDesSeuils.ResumeLayout(False)
        Me.gbSelectionDesSeuils.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents gbSelectionDesSeuils As System.Windows.Forms.GroupBox
    Friend WithEvents rbSeuil3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbSeuil2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbSeuil1 As System.Windows.Forms.RadioButton
    Friend WithEvents elemSel As Syvoza.slCommun.ucBaseElemSel
    Friend WithEvents UcFileSelector1 As Syvoza.slTools.ucFileSelector
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
