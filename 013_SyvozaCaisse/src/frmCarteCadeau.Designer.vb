<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCarteCadeau
    Inherits Syvoza.slBase.frmBaseDlg

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents tbCodeBarre As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbObs As C1.Win.C1Input.C1TextBox
    Friend WithEvents lblInvalidCode As System.Windows.Forms.Label
    Friend WithEvents tbMontant As C1.Win.C1Input.C1TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCarteCadeau))
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbCodeBarre = New C1.Win.C1Input.C1TextBox
        Me.tbMontant = New C1.Win.C1Input.C1TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btCancel = New System.Windows.Forms.Button
        Me.btOK = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbObs = New C1.Win.C1Input.C1TextBox
        Me.lblInvalidCode = New System.Windows.Forms.Label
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
        resources.ApplyResources(Me.tbCodeBarre, "tbCodeBarre")
        Me.tbCodeBarre.DataType = GetType(Long)
        Me.tbCodeBarre.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbCodeBarre.ErrorInfo.ShowErrorMessage"), Boolean)
        Me.tbCodeBarre.Name = "tbCodeBarre"
        Me.tbCodeBarre.NumericInputKeys = CType(0, C1.Win.C1Input.NumericInputKeyFlags)
        '
        'tbMontant
        '
        resources.ApplyResources(Me.tbMontant, "tbMontant")
        Me.tbMontant.DataType = GetType(Double)
        Me.tbMontant.Name = "tbMontant"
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
        '
        'lblInvalidCode
        '
        Me.lblInvalidCode.ForeColor = System.Drawing.Color.Red
        resources.ApplyResources(Me.lblInvalidCode, "lblInvalidCode")
        Me.lblInvalidCode.Name = "lblInvalidCode"
        '
        'frmCarteCadeau
        '
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.lblInvalidCode)
        Me.Controls.Add(Me.tbObs)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbMontant)
        Me.Controls.Add(Me.tbCodeBarre)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmCarteCadeau"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        CType(Me.tbCodeBarre, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMontant, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbObs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
