<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAutoFactInterne
    Inherits Syvoza.slBase.frmBaseDlg

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAutoFactInterne))
        Me.dtpDate = New C1.Win.C1Input.C1DateEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbNbrPrint = New System.Windows.Forms.NumericUpDown()
        Me.btStart = New System.Windows.Forms.Button()
        Me.DSRechBLInterne = New C1.Data.C1DataSet()
        Me.dvLivrInterne = New C1.Data.C1DataView()
        Me.btClose = New System.Windows.Forms.Button()
        Me.tbLog = New System.Windows.Forms.RichTextBox()
        Me.ucDateSel = New Syvoza.slCommun.ucDateRange()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblDestT = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblExpT = New System.Windows.Forms.Label()
        Me.lblMentiontaxeFacture = New System.Windows.Forms.Label()
        Me.tbPTP = New C1.Win.C1Input.C1TextBox()
        Me.UcPrinterList1 = New Syvoza.slCommun.ucPrinterList()
        CType(Me.dtpDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbNbrPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSRechBLInterne, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvLivrInterne, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPTP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtpDate
        '
        Me.dtpDate.Calendar.ShowClearButton = CType(resources.GetObject("dtpDate.Calendar.ShowClearButton"), Boolean)
        Me.dtpDate.Calendar.ShowToday = True
        resources.ApplyResources(Me.dtpDate, "dtpDate")
        Me.dtpDate.Name = "dtpDate"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Name = "Label3"
        '
        'tbNbrPrint
        '
        resources.ApplyResources(Me.tbNbrPrint, "tbNbrPrint")
        Me.tbNbrPrint.Name = "tbNbrPrint"
        Me.tbNbrPrint.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btStart
        '
        resources.ApplyResources(Me.btStart, "btStart")
        Me.btStart.Name = "btStart"
        Me.btStart.UseVisualStyleBackColor = True
        '
        'DSRechBLInterne
        '
        Me.DSRechBLInterne.DataLibrary = "slDataLibrary"
        Me.DSRechBLInterne.DataLibraryUrl = ""
        Me.DSRechBLInterne.DataSetDef = "DSRechBLI"
        Me.DSRechBLInterne.FillOnRequest = False
        Me.DSRechBLInterne.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSRechBLInterne.Name = "DSRechBLInterne"
        Me.DSRechBLInterne.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSRechBLInterne.SchemaDef = Nothing
        '
        'dvLivrInterne
        '
        Me.dvLivrInterne.AllowAddNew = False
        Me.dvLivrInterne.AllowDelete = False
        Me.dvLivrInterne.DataSet = Me.DSRechBLInterne
        Me.dvLivrInterne.ReadOnly = True
        Me.dvLivrInterne.TableName = ""
        Me.dvLivrInterne.TableViewName = "RechLivInterne"
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btClose, "btClose")
        Me.btClose.Name = "btClose"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'tbLog
        '
        resources.ApplyResources(Me.tbLog, "tbLog")
        Me.tbLog.Name = "tbLog"
        Me.tbLog.ReadOnly = True
        '
        'ucDateSel
        '
        Me.ucDateSel.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.ucDateSel, "ucDateSel")
        Me.ucDateSel.Name = "ucDateSel"
        Me.ucDateSel.TitleBold = False
        Me.ucDateSel.TitleText = "&Période des B.L.I."
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Name = "Label1"
        '
        'lblDestT
        '
        Me.lblDestT.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblDestT, "lblDestT")
        Me.lblDestT.Name = "lblDestT"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Name = "Label4"
        '
        'lblExpT
        '
        resources.ApplyResources(Me.lblExpT, "lblExpT")
        Me.lblExpT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExpT.Name = "lblExpT"
        '
        'lblMentiontaxeFacture
        '
        resources.ApplyResources(Me.lblMentiontaxeFacture, "lblMentiontaxeFacture")
        Me.lblMentiontaxeFacture.ForeColor = System.Drawing.Color.Blue
        Me.lblMentiontaxeFacture.Name = "lblMentiontaxeFacture"
        '
        'tbPTP
        '
        Me.tbPTP.DataType = GetType(Double)
        resources.ApplyResources(Me.tbPTP, "tbPTP")
        Me.tbPTP.Name = "tbPTP"
        '
        'UcPrinterList1
        '
        resources.ApplyResources(Me.UcPrinterList1, "UcPrinterList1")
        Me.UcPrinterList1.Name = "UcPrinterList1"
        '
        'frmAutoFactInterne
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundColor = System.Drawing.Color.DarkGray
        Me.CancelButton = Me.btClose
        Me.Controls.Add(Me.UcPrinterList1)
        Me.Controls.Add(Me.tbPTP)
        Me.Controls.Add(Me.lblMentiontaxeFacture)
        Me.Controls.Add(Me.lblExpT)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblDestT)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbLog)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btStart)
        Me.Controls.Add(Me.tbNbrPrint)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dtpDate)
        Me.Controls.Add(Me.ucDateSel)
        Me.Name = "frmAutoFactInterne"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        CType(Me.dtpDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbNbrPrint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSRechBLInterne, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvLivrInterne, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbPTP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents ucDateSel As Syvoza.slCommun.ucDateRange
    Friend WithEvents dtpDate As C1.Win.C1Input.C1DateEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbNbrPrint As System.Windows.Forms.NumericUpDown
    Friend WithEvents btStart As System.Windows.Forms.Button
    Friend WithEvents DSRechBLInterne As C1.Data.C1DataSet
    Friend WithEvents dvLivrInterne As C1.Data.C1DataView
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents tbLog As System.Windows.Forms.RichTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblDestT As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblExpT As System.Windows.Forms.Label
    Friend WithEvents lblMentiontaxeFacture As System.Windows.Forms.Label
    Protected Friend WithEvents tbPTP As C1.Win.C1Input.C1TextBox
    Friend WithEvents UcPrinterList1 As Syvoza.slCommun.ucPrinterList
End Class
