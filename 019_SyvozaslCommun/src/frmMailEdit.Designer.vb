<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMailEdit
    Inherits slBase.frmBaseDlg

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
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMailEdit))
        Me.lblDestinataire = New System.Windows.Forms.Label()
        Me.lblAdresseEmail = New System.Windows.Forms.Label()
        Me.lblCategorie = New System.Windows.Forms.Label()
        Me.tbDest = New System.Windows.Forms.TextBox()
        Me.tbAddress = New System.Windows.Forms.TextBox()
        Me.cbCategory = New System.Windows.Forms.ComboBox()
        Me.btValiderF8 = New System.Windows.Forms.Button()
        Me.btAnnuler = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblDestinataire
        '
        resources.ApplyResources(Me.lblDestinataire, "lblDestinataire")
        Me.lblDestinataire.Name = "lblDestinataire"
        '
        'lblAdresseEmail
        '
        resources.ApplyResources(Me.lblAdresseEmail, "lblAdresseEmail")
        Me.lblAdresseEmail.Name = "lblAdresseEmail"
        '
        'lblCategorie
        '
        resources.ApplyResources(Me.lblCategorie, "lblCategorie")
        Me.lblCategorie.Name = "lblCategorie"
        '
        'tbDest
        '
        resources.ApplyResources(Me.tbDest, "tbDest")
        Me.tbDest.Name = "tbDest"
        '
        'tbAddress
        '
        resources.ApplyResources(Me.tbAddress, "tbAddress")
        Me.tbAddress.Name = "tbAddress"
        '
        'cbCategory
        '
        Me.cbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCategory.FormattingEnabled = True
        resources.ApplyResources(Me.cbCategory, "cbCategory")
        Me.cbCategory.Name = "cbCategory"
        '
        'btValiderF8
        '
        Me.btValiderF8.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btValiderF8, "btValiderF8")
        Me.btValiderF8.Name = "btValiderF8"
        Me.btValiderF8.UseVisualStyleBackColor = True
        '
        'btAnnuler
        '
        Me.btAnnuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btAnnuler, "btAnnuler")
        Me.btAnnuler.Name = "btAnnuler"
        Me.btAnnuler.UseVisualStyleBackColor = True
        '
        'frmMailEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btAnnuler
        Me.Controls.Add(Me.btAnnuler)
        Me.Controls.Add(Me.btValiderF8)
        Me.Controls.Add(Me.cbCategory)
        Me.Controls.Add(Me.tbAddress)
        Me.Controls.Add(Me.tbDest)
        Me.Controls.Add(Me.lblCategorie)
        Me.Controls.Add(Me.lblAdresseEmail)
        Me.Controls.Add(Me.lblDestinataire)
        Me.Name = "frmMailEdit"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDestinataire As System.Windows.Forms.Label
    Friend WithEvents lblAdresseEmail As System.Windows.Forms.Label
    Friend WithEvents lblCategorie As System.Windows.Forms.Label
    Friend WithEvents tbDest As System.Windows.Forms.TextBox
    Friend WithEvents tbAddress As System.Windows.Forms.TextBox
    Friend WithEvents cbCategory As System.Windows.Forms.ComboBox
    Friend WithEvents btValiderF8 As System.Windows.Forms.Button
    Friend WithEvents btAnnuler As System.Windows.Forms.Button
End Class
