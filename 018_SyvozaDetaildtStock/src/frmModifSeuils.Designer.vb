<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmModifSeuils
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmModifSeuils))
        Me.lblRemiseTout = New System.Windows.Forms.Label()
        Me.chkOnlySelected = New System.Windows.Forms.CheckBox()
        Me.gbSelectionDesSeuils = New System.Windows.Forms.GroupBox()
        Me.chkSeuil3 = New System.Windows.Forms.CheckBox()
        Me.chkSeuil2 = New System.Windows.Forms.CheckBox()
        Me.chkSeuil1 = New System.Windows.Forms.CheckBox()
        Me.lblNouvelleValeur = New System.Windows.Forms.Label()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.tbSeuil = New C1.Win.C1Input.C1NumericEdit()
        Me.gbSelectionDesSeuils.SuspendLayout()
        CType(Me.tbSeuil, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblRemiseTout
        '
        resources.ApplyResources(Me.lblRemiseTout, "lblRemiseTout")
        Me.lblRemiseTout.Name = "lblRemiseTout"
        '
        'chkOnlySelected
        '
        Me.chkOnlySelected.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.chkOnlySelected, "chkOnlySelected")
        Me.chkOnlySelected.Name = "chkOnlySelected"
        Me.tTip.SetToolTip(Me.chkOnlySelected, resources.GetString("chkOnlySelected.ToolTip"))
        Me.chkOnlySelected.UseVisualStyleBackColor = False
        '
        'gbSelectionDesSeuils
        '
        Me.gbSelectionDesSeuils.Controls.Add(Me.chkSeuil3)
        Me.gbSelectionDesSeuils.Controls.Add(Me.chkSeuil2)
        Me.gbSelectionDesSeuils.Controls.Add(Me.chkSeuil1)
        resources.ApplyResources(Me.gbSelectionDesSeuils, "gbSelectionDesSeuils")
        Me.gbSelectionDesSeuils.Name = "gbSelectionDesSeuils"
        Me.gbSelectionDesSeuils.TabStop = False
        '
        'chkSeuil3
        '
        resources.ApplyResources(Me.chkSeuil3, "chkSeuil3")
        Me.chkSeuil3.BackColor = System.Drawing.Color.Transparent
        Me.chkSeuil3.Name = "chkSeuil3"
        Me.chkSeuil3.UseVisualStyleBackColor = False
        '
        'chkSeuil2
        '
        resources.ApplyResources(Me.chkSeuil2, "chkSeuil2")
        Me.chkSeuil2.BackColor = System.Drawing.Color.Transparent
        Me.chkSeuil2.Name = "chkSeuil2"
        Me.chkSeuil2.UseVisualStyleBackColor = False
        '
        'chkSeuil1
        '
        resources.ApplyResources(Me.chkSeuil1, "chkSeuil1")
        Me.chkSeuil1.BackColor = System.Drawing.Color.Transparent
        Me.chkSeuil1.Name = "chkSeuil1"
        Me.chkSeuil1.UseVisualStyleBackColor = False
        '
        'lblNouvelleValeur
        '
        resources.ApplyResources(Me.lblNouvelleValeur, "lblNouvelleValeur")
        Me.lblNouvelleValeur.Name = "lblNouvelleValeur"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'tbSeuil
        '
        Me.tbSeuil.AutoOpen = False
        resources.ApplyResources(Me.tbSeuil, "tbSeuil")
        Me.tbSeuil.Calculator.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.tbSeuil.Calculator.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
        Me.tbSeuil.Calculator.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
        Me.tbSeuil.ImagePadding = New System.Windows.Forms.Padding(0, 0, 0, 0)
        Me.tbSeuil.Name = "tbSeuil"
        '
        'frmModifSeuils
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.tbSeuil)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.lblNouvelleValeur)
        Me.Controls.Add(Me.gbSelectionDesSeuils)
        Me.Controls.Add(Me.lblRemiseTout)
        Me.Controls.Add(Me.chkOnlySelected)
        Me.Name = "frmModifSeuils"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        Me.gbSelectionDesSeuils.ResumeLayout(False)
        Me.gbSelectionDesSeuils.PerformLayout()
        CType(Me.tbSeuil, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblRemiseTout As System.Windows.Forms.Label
    Friend WithEvents chkOnlySelected As System.Windows.Forms.CheckBox
    Friend WithEvents gbSelectionDesSeuils As System.Windows.Forms.GroupBox
    Friend WithEvents chkSeuil3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkSeuil2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkSeuil1 As System.Windows.Forms.CheckBox
    Friend WithEvents lblNouvelleValeur As System.Windows.Forms.Label
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents tbSeuil As C1.Win.C1Input.C1NumericEdit
End Class
