<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintSeuilOpt
    Inherits Syvoza.slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btPrint As System.Windows.Forms.Button
    Friend WithEvents btPrintDetailMod As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbNiveau3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbNiveau2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbNiveau1 As System.Windows.Forms.RadioButton
    Friend WithEvents UcPrintOrientation As slCommun.ucOrientation
    Friend WithEvents UcPrinterList1 As slCommun.ucPrinterList
    Friend WithEvents btPrintDetailMag As System.Windows.Forms.Button

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintSeuilOpt))
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btPrint = New System.Windows.Forms.Button()
        Me.btPrintDetailMod = New System.Windows.Forms.Button()
        Me.btPrintDetailMag = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbNiveau3 = New System.Windows.Forms.RadioButton()
        Me.rbNiveau2 = New System.Windows.Forms.RadioButton()
        Me.rbNiveau1 = New System.Windows.Forms.RadioButton()
        Me.UcPrintOrientation = New slCommun.ucOrientation()
        Me.UcPrinterList1 = New slCommun.ucPrinterList()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'btPrint
        '
        Me.btPrint.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btPrint, "btPrint")
        Me.btPrint.Name = "btPrint"
        '
        'btPrintDetailMod
        '
        Me.btPrintDetailMod.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btPrintDetailMod, "btPrintDetailMod")
        Me.btPrintDetailMod.Name = "btPrintDetailMod"
        '
        'btPrintDetailMag
        '
        Me.btPrintDetailMag.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btPrintDetailMag, "btPrintDetailMag")
        Me.btPrintDetailMag.Name = "btPrintDetailMag"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbNiveau3)
        Me.GroupBox1.Controls.Add(Me.rbNiveau2)
        Me.GroupBox1.Controls.Add(Me.rbNiveau1)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'rbNiveau3
        '
        resources.ApplyResources(Me.rbNiveau3, "rbNiveau3")
        Me.rbNiveau3.Name = "rbNiveau3"
        Me.rbNiveau3.UseVisualStyleBackColor = True
        '
        'rbNiveau2
        '
        resources.ApplyResources(Me.rbNiveau2, "rbNiveau2")
        Me.rbNiveau2.Name = "rbNiveau2"
        Me.rbNiveau2.UseVisualStyleBackColor = True
        '
        'rbNiveau1
        '
        resources.ApplyResources(Me.rbNiveau1, "rbNiveau1")
        Me.rbNiveau1.Checked = True
        Me.rbNiveau1.Name = "rbNiveau1"
        Me.rbNiveau1.TabStop = True
        Me.rbNiveau1.UseVisualStyleBackColor = True
        '
        'UcPrintOrientation
        '
        resources.ApplyResources(Me.UcPrintOrientation, "UcPrintOrientation")
        Me.UcPrintOrientation.Name = "UcPrintOrientation"
        Me.UcPrintOrientation.Orientation = Syvoza.slCommun.defs.EPrintMode.bsxRptLandscape
        '
        'UcPrinterList1
        '
        resources.ApplyResources(Me.UcPrinterList1, "UcPrinterList1")
        Me.UcPrinterList1.Name = "UcPrinterList1"
        '
        'frmPrintSeuilOpt
        '
        Me.AcceptButton = Me.btPrint
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.btCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.UcPrintOrientation)
        Me.Controls.Add(Me.UcPrinterList1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btPrintDetailMag)
        Me.Controls.Add(Me.btPrintDetailMod)
        Me.Controls.Add(Me.btPrint)
        Me.Controls.Add(Me.btCancel)
        Me.Name = "frmPrintSeuilOpt"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
