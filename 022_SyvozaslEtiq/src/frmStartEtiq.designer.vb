<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStartEtiq
    Inherits Syvoza.slBase.frmBaseDlg

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStartEtiq))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbRow = New C1.Win.C1Input.C1NumericEdit()
        Me.lblMaxRow = New System.Windows.Forms.Label()
        Me.lblMaxCol = New System.Windows.Forms.Label()
        Me.tbCol = New C1.Win.C1Input.C1NumericEdit()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btOK = New System.Windows.Forms.Button()
        Me.chkSkipLast = New System.Windows.Forms.CheckBox()
        Me.lblNbrEtiq = New System.Windows.Forms.Label()
        Me.btCancel = New System.Windows.Forms.Button()
        CType(Me.tbRow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbCol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        'tbRow
        '
        resources.ApplyResources(Me.tbRow, "tbRow")
        Me.tbRow.Name = "tbRow"
        Me.tbRow.Tag = Nothing
        '
        'lblMaxRow
        '
        resources.ApplyResources(Me.lblMaxRow, "lblMaxRow")
        Me.lblMaxRow.Name = "lblMaxRow"
        '
        'lblMaxCol
        '
        resources.ApplyResources(Me.lblMaxCol, "lblMaxCol")
        Me.lblMaxCol.Name = "lblMaxCol"
        '
        'tbCol
        '
        resources.ApplyResources(Me.tbCol, "tbCol")
        Me.tbCol.Name = "tbCol"
        Me.tbCol.Tag = Nothing
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'btOK
        '
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'chkSkipLast
        '
        resources.ApplyResources(Me.chkSkipLast, "chkSkipLast")
        Me.chkSkipLast.Name = "chkSkipLast"
        Me.chkSkipLast.UseVisualStyleBackColor = True
        '
        'lblNbrEtiq
        '
        resources.ApplyResources(Me.lblNbrEtiq, "lblNbrEtiq")
        Me.lblNbrEtiq.Name = "lblNbrEtiq"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'frmStartEtiq
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.btCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.lblNbrEtiq)
        Me.Controls.Add(Me.chkSkipLast)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.lblMaxCol)
        Me.Controls.Add(Me.tbCol)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblMaxRow)
        Me.Controls.Add(Me.tbRow)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmStartEtiq"
        CType(Me.tbRow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbCol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbRow As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents lblMaxRow As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents lblMaxCol As System.Windows.Forms.Label
    Friend WithEvents chkSkipLast As System.Windows.Forms.CheckBox
    Friend WithEvents lblNbrEtiq As System.Windows.Forms.Label
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents tbCol As C1.Win.C1Input.C1NumericEdit
End Class
