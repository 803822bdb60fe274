<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAcompte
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents tbCodeBarre As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbObs As C1.Win.C1Input.C1TextBox
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents tbMontant As C1.Win.C1Input.C1TextBox
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAcompte))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbCodeBarre = New C1.Win.C1Input.C1TextBox()
        Me.tbMontant = New C1.Win.C1Input.C1TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbObs = New C1.Win.C1Input.C1TextBox()
        Me.lblDesc = New System.Windows.Forms.Label()
        CType(Me.tbCodeBarre, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMontant, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbObs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'tbCodeBarre
        '
        Me.tbCodeBarre.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbCodeBarre.ErrorInfo.ShowErrorMessage"), Boolean)
        resources.ApplyResources(Me.tbCodeBarre, "tbCodeBarre")
        Me.tbCodeBarre.Name = "tbCodeBarre"
        Me.tbCodeBarre.NumericInputKeys = CType(0, C1.Win.C1Input.NumericInputKeyFlags)
        Me.tbCodeBarre.Tag = Nothing
        '
        'tbMontant
        '
        Me.tbMontant.DataType = GetType(Double)
        resources.ApplyResources(Me.tbMontant, "tbMontant")
        Me.tbMontant.Name = "tbMontant"
        Me.tbMontant.Tag = Nothing
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'btOK
        '
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'tbObs
        '
        resources.ApplyResources(Me.tbObs, "tbObs")
        Me.tbObs.Name = "tbObs"
        Me.tbObs.Tag = Nothing
        '
        'lblDesc
        '
        Me.lblDesc.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.lblDesc, "lblDesc")
        Me.lblDesc.Name = "lblDesc"
        '
        'frmAcompte
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.tbObs)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbMontant)
        Me.Controls.Add(Me.tbCodeBarre)
        Me.Controls.Add(Me.Label1)
        Me.HelpIndex = Syvoza.slBase.HelpPage.AddAcom
        Me.Name = "frmAcompte"
        Me.VisualStyleHolder = CType(1, C1.Win.C1Ribbon.VisualStyle)
        CType(Me.tbCodeBarre, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMontant, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbObs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
