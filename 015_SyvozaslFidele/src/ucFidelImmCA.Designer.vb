<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFidelImmCA
    Inherits ucBaseFidel

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents tbFidMois As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbFidReduc As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbFidMontant As C1.Win.C1Input.C1TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFidelImmCA))
        Me.tbFidMois = New C1.Win.C1Input.C1TextBox()
        Me.tbFidMontant = New C1.Win.C1Input.C1TextBox()
        Me.tbFidReduc = New C1.Win.C1Input.C1TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.tbFidMois, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbFidMontant, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbFidReduc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbFidMois
        '
        Me.tbFidMois.DataType = GetType(Short)
        resources.ApplyResources(Me.tbFidMois, "tbFidMois")
        Me.tbFidMois.Name = "tbFidMois"
        Me.tbFidMois.NumericInputKeys = CType(0, C1.Win.C1Input.NumericInputKeyFlags)
        '
        'tbFidMontant
        '
        Me.tbFidMontant.DataType = GetType(Decimal)
        resources.ApplyResources(Me.tbFidMontant, "tbFidMontant")
        Me.tbFidMontant.Name = "tbFidMontant"
        '
        'tbFidReduc
        '
        Me.tbFidReduc.DataType = GetType(Decimal)
        resources.ApplyResources(Me.tbFidReduc, "tbFidReduc")
        Me.tbFidReduc.Name = "tbFidReduc"
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ucFidelImmCA
        '
        Me.Controls.Add(Me.tbFidMois)
        Me.Controls.Add(Me.tbFidMontant)
        Me.Controls.Add(Me.tbFidReduc)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ucFidelImmCA"
        CType(Me.tbFidMois, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbFidMontant, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbFidReduc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
