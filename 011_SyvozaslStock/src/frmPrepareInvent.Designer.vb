Partial Class frmPrepareInvent
    Inherits Syvoza.slBase.frmBaseDlg

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Protected Friend WithEvents lblMagT As System.Windows.Forms.Label
    Protected Friend WithEvents lblMag As System.Windows.Forms.Label
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents dtpDate As C1.Win.C1Input.C1DateEdit
    Friend WithEvents rbStockActuel As System.Windows.Forms.RadioButton
    Friend WithEvents rbStockDate As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btOK As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrepareInvent))
        Me.lblMagT = New System.Windows.Forms.Label()
        Me.lblMag = New System.Windows.Forms.Label()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.rbStockActuel = New System.Windows.Forms.RadioButton()
        Me.rbStockDate = New System.Windows.Forms.RadioButton()
        Me.dtpDate = New C1.Win.C1Input.C1DateEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.dtpDate,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'lblMagT
        '
        Me.lblMagT.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblMagT, "lblMagT")
        Me.lblMagT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMagT.Name = "lblMagT"
        '
        'lblMag
        '
        Me.lblMag.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMag.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblMag, "lblMag")
        Me.lblMag.Name = "lblMag"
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
        'rbStockActuel
        '
        Me.rbStockActuel.Checked = true
        resources.ApplyResources(Me.rbStockActuel, "rbStockActuel")
        Me.rbStockActuel.Name = "rbStockActuel"
        Me.rbStockActuel.TabStop = true
        '
        'rbStockDate
        '
        resources.ApplyResources(Me.rbStockDate, "rbStockDate")
        Me.rbStockDate.Name = "rbStockDate"
        '
        'dtpDate
        '
        Me.dtpDate.Calendar.ShowClearButton = CType(resources.GetObject("dtpDate.Calendar.ShowClearButton"),Boolean)
        Me.dtpDate.Calendar.ShowToday = true
        resources.ApplyResources(Me.dtpDate, "dtpDate")
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Tag = Nothing
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'frmPrepareInvent
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(192,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtpDate)
        Me.Controls.Add(Me.rbStockDate)
        Me.Controls.Add(Me.rbStockActuel)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.lblMagT)
        Me.Controls.Add(Me.lblMag)
        Me.Name = "frmPrepareInvent"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        CType(Me.dtpDate,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub

End Class
