Partial Class frmInventType
    Inherits Syvoza.slBase.frmBaseDlg

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form. 
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents rbAll As System.Windows.Forms.RadioButton
    Friend WithEvents rbFourn As System.Windows.Forms.RadioButton
    Friend WithEvents rbCat As System.Windows.Forms.RadioButton
    Friend WithEvents rbModel As System.Windows.Forms.RadioButton
    Friend WithEvents rbPartiel As System.Windows.Forms.RadioButton
    Friend WithEvents rbCrit As System.Windows.Forms.RadioButton

    Private components As System.ComponentModel.IContainer
    'NOTE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInventType))
        Me.rbAll = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rbFourn = New System.Windows.Forms.RadioButton()
        Me.rbCat = New System.Windows.Forms.RadioButton()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.rbModel = New System.Windows.Forms.RadioButton()
        Me.rbCrit = New System.Windows.Forms.RadioButton()
        Me.rbPartiel = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout
        '
        'rbAll
        '
        Me.rbAll.Checked = true
        resources.ApplyResources(Me.rbAll, "rbAll")
        Me.rbAll.Name = "rbAll"
        Me.rbAll.TabStop = true
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'rbFourn
        '
        resources.ApplyResources(Me.rbFourn, "rbFourn")
        Me.rbFourn.Name = "rbFourn"
        '
        'rbCat
        '
        resources.ApplyResources(Me.rbCat, "rbCat")
        Me.rbCat.Name = "rbCat"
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
        'rbModel
        '
        resources.ApplyResources(Me.rbModel, "rbModel")
        Me.rbModel.Name = "rbModel"
        '
        'rbCrit
        '
        resources.ApplyResources(Me.rbCrit, "rbCrit")
        Me.rbCrit.Name = "rbCrit"
        '
        'rbPartiel
        '
        resources.ApplyResources(Me.rbPartiel, "rbPartiel")
        Me.rbPartiel.Name = "rbPartiel"
        '
        'frmInventType
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(192,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.CancelButton = Me.btCancel
        Me.ControlBox = false
        Me.Controls.Add(Me.rbPartiel)
        Me.Controls.Add(Me.rbCrit)
        Me.Controls.Add(Me.rbModel)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.rbCat)
        Me.Controls.Add(Me.rbFourn)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rbAll)
        Me.KeepDialogPosition = false
        Me.Name = "frmInventType"
        Me.ResumeLayout(false)

End Sub

End Class
