Partial Class frmEnterEAN
    Inherits Syvoza.slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEnterEAN))
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btDelete = New System.Windows.Forms.Button()
        Me.lblError = New System.Windows.Forms.Label()
        Me.tbEAN = New C1.Win.C1Input.C1TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblCoul = New System.Windows.Forms.Label()
        Me.lblTaille = New System.Windows.Forms.Label()
        CType(Me.tbEAN,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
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
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btDelete
        '
        Me.btDelete.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btDelete, "btDelete")
        Me.btDelete.Name = "btDelete"
        '
        'lblError
        '
        Me.lblError.ForeColor = System.Drawing.Color.Red
        resources.ApplyResources(Me.lblError, "lblError")
        Me.lblError.Name = "lblError"
        '
        'tbEAN
        '
        resources.ApplyResources(Me.tbEAN, "tbEAN")
        Me.tbEAN.Name = "tbEAN"
        Me.tbEAN.NumericInputKeys = CType(0,C1.Win.C1Input.NumericInputKeyFlags)
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'lblCoul
        '
        resources.ApplyResources(Me.lblCoul, "lblCoul")
        Me.lblCoul.Name = "lblCoul"
        '
        'lblTaille
        '
        resources.ApplyResources(Me.lblTaille, "lblTaille")
        Me.lblTaille.Name = "lblTaille"
        '
        'frmEnterEAN
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.DarkGray
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.lblTaille)
        Me.Controls.Add(Me.lblCoul)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbEAN)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.btDelete)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeepDialogPosition = false
        Me.Name = "frmEnterEAN"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2013
        CType(Me.tbEAN,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents tbEAN As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblCoul As System.Windows.Forms.Label
    Friend WithEvents lblTaille As System.Windows.Forms.Label
    Friend WithEvents btDelete As System.Windows.Forms.Button
End Class
