<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEtiqColisSelection
    Inherits Syvoza.slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents tbColis As C1.Win.C1Input.C1TextBox
    Friend WithEvents UcFileSelector1 As slTools.ucFileSelector
    Friend WithEvents rbPCL As System.Windows.Forms.RadioButton
    Friend WithEvents rbCode As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbQuantite As C1.Win.C1Input.C1TextBox
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEtiqColisSelection))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.tbColis = New C1.Win.C1Input.C1TextBox()
        Me.tbQuantite = New C1.Win.C1Input.C1TextBox()
        Me.UcFileSelector1 = New Syvoza.slTools.ucFileSelector()
        Me.rbPCL = New System.Windows.Forms.RadioButton()
        Me.rbCode = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.tbColis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbQuantite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'tbColis
        '
        resources.ApplyResources(Me.tbColis, "tbColis")
        Me.tbColis.Name = "tbColis"
        '
        'tbQuantite
        '
        resources.ApplyResources(Me.tbQuantite, "tbQuantite")
        Me.tbQuantite.DataType = GetType(Integer)
        Me.tbQuantite.Name = "tbQuantite"
        '
        'UcFileSelector1
        '
        Me.UcFileSelector1.CustomFilter = Nothing
        Me.UcFileSelector1.FileName = ""
        Me.UcFileSelector1.FileSelectionType = Syvoza.slTools.ucFileSelector.TypeRecherche.Fichier
        Me.UcFileSelector1.Filter = Syvoza.slTools.ucFileSelector.FilterType.ModelesRapport
        Me.UcFileSelector1.InitialDir = Syvoza.slTools.ucFileSelector.RepertoirInitial.Utilisateur
        Me.UcFileSelector1.IsOptional = False
        resources.ApplyResources(Me.UcFileSelector1, "UcFileSelector1")
        Me.UcFileSelector1.LongDesc = "Fichier d'étiquettes"
        Me.UcFileSelector1.Name = "UcFileSelector1"
        Me.UcFileSelector1.ShortDesc = ""
        '
        'rbPCL
        '
        resources.ApplyResources(Me.rbPCL, "rbPCL")
        Me.rbPCL.Name = "rbPCL"
        Me.rbPCL.UseVisualStyleBackColor = True
        '
        'rbCode
        '
        resources.ApplyResources(Me.rbCode, "rbCode")
        Me.rbCode.Checked = True
        Me.rbCode.Name = "rbCode"
        Me.rbCode.TabStop = True
        Me.rbCode.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'frmEtiqColisSelection
        '
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbQuantite)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.rbPCL)
        Me.Controls.Add(Me.tbColis)
        Me.Controls.Add(Me.rbCode)
        Me.Controls.Add(Me.UcFileSelector1)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Name = "frmEtiqColisSelection"
        CType(Me.tbColis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbQuantite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
