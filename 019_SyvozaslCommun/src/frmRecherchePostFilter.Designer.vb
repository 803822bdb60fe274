<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRecherchePostFilter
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRecherchePostFilter))
        Me.cFournList = New Syvoza.slTools.CheckedListItemBox(Me.components)
        Me.cCategList = New Syvoza.slTools.CheckedListItemBox(Me.components)
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btClearFilter = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cFournList
        '
        Me.cFournList.DisplayMember = "Value"
        Me.cFournList.FormattingEnabled = True
        resources.ApplyResources(Me.cFournList, "cFournList")
        Me.cFournList.Name = "cFournList"
        Me.cFournList.ValueMember = "ID"
        '
        'cCategList
        '
        Me.cCategList.DisplayMember = "Value"
        Me.cCategList.FormattingEnabled = True
        resources.ApplyResources(Me.cCategList, "cCategList")
        Me.cCategList.Name = "cCategList"
        Me.cCategList.ValueMember = "ID"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'btClearFilter
        '
        resources.ApplyResources(Me.btClearFilter, "btClearFilter")
        Me.btClearFilter.Name = "btClearFilter"
        Me.btClearFilter.UseVisualStyleBackColor = True
        '
        'frmRecherchePostFilter
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btClearFilter)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.cCategList)
        Me.Controls.Add(Me.cFournList)
        Me.Name = "frmRecherchePostFilter"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cFournList As Syvoza.slTools.CheckedListItemBox
    Friend WithEvents cCategList As Syvoza.slTools.CheckedListItemBox
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btClearFilter As System.Windows.Forms.Button
End Class
