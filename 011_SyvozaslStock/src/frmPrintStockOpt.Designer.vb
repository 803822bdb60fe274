<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintStockOpt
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
    Friend WithEvents btPrintDetailMag As System.Windows.Forms.Button
    Friend WithEvents UcPrintOrientation As slCommun.ucOrientation
    Friend WithEvents UcPrinterList1 As slCommun.ucPrinterList

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintStockOpt))
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btPrint = New System.Windows.Forms.Button()
        Me.btPrintDetailMod = New System.Windows.Forms.Button()
        Me.btPrintDetailMag = New System.Windows.Forms.Button()
        Me.UcPrintOrientation = New slCommun.ucOrientation()
        Me.UcPrinterList1 = New slCommun.ucPrinterList()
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
        'frmPrintStockOpt
        '
        Me.AcceptButton = Me.btPrint
        Me.CancelButton = Me.btCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.UcPrintOrientation)
        Me.Controls.Add(Me.UcPrinterList1)
        Me.Controls.Add(Me.btPrintDetailMag)
        Me.Controls.Add(Me.btPrintDetailMod)
        Me.Controls.Add(Me.btPrint)
        Me.Controls.Add(Me.btCancel)
        Me.Name = "frmPrintStockOpt"
        Me.ResumeLayout(False)

    End Sub
End Class
