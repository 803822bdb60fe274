<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFidelBonAchatCA
    Inherits Syvoza.slFidele.ucBaseFidel

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbFidMois As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbMontantBon As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbFidJoursValidite As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btTalonBon As System.Windows.Forms.Button
    Friend WithEvents tbFidMontant As C1.Win.C1Input.C1TextBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFidelBonAchatCA))
        Me.tbFidMois = New C1.Win.C1Input.C1TextBox()
        Me.tbFidMontant = New C1.Win.C1Input.C1TextBox()
        Me.tbMontantBon = New C1.Win.C1Input.C1TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbFidJoursValidite = New C1.Win.C1Input.C1TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btTalonBon = New System.Windows.Forms.Button()
        CType(Me.tbFidMois, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbFidMontant, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMontantBon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbFidJoursValidite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbFidMois
        '
        Me.tbFidMois.DataType = GetType(Short)
        resources.ApplyResources(Me.tbFidMois, "tbFidMois")
        Me.tbFidMois.Name = "tbFidMois"
        Me.tbFidMois.NumericInputKeys = C1.Win.C1Input.NumericInputKeyFlags.None
        '
        'tbFidMontant
        '
        Me.tbFidMontant.DataType = GetType(Decimal)
        resources.ApplyResources(Me.tbFidMontant, "tbFidMontant")
        Me.tbFidMontant.Name = "tbFidMontant"
        '
        'tbMontantBon
        '
        Me.tbMontantBon.DataType = GetType(Decimal)
        resources.ApplyResources(Me.tbMontantBon, "tbMontantBon")
        Me.tbMontantBon.Name = "tbMontantBon"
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
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'tbFidJoursValidite
        '
        Me.tbFidJoursValidite.DataType = GetType(Short)
        resources.ApplyResources(Me.tbFidJoursValidite, "tbFidJoursValidite")
        Me.tbFidJoursValidite.Name = "tbFidJoursValidite"
        Me.tbFidJoursValidite.NumericInputKeys = C1.Win.C1Input.NumericInputKeyFlags.None
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'btTalonBon
        '
        resources.ApplyResources(Me.btTalonBon, "btTalonBon")
        Me.btTalonBon.Name = "btTalonBon"
        Me.btTalonBon.UseVisualStyleBackColor = True
        '
        'ucFidelBonAchatCA
        '
        Me.Controls.Add(Me.btTalonBon)
        Me.Controls.Add(Me.tbFidJoursValidite)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbFidMois)
        Me.Controls.Add(Me.tbFidMontant)
        Me.Controls.Add(Me.tbMontantBon)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ucFidelBonAchatCA"
        CType(Me.tbFidMois, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbFidMontant, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMontantBon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbFidJoursValidite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
