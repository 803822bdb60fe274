<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStockConsult
    Inherits Syvoza.slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStockConsult))
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btPrint = New System.Windows.Forms.Button()
        Me.lblMag = New System.Windows.Forms.Label()
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.btChangeGrouping = New System.Windows.Forms.Button()
        Me.btVenteUseCode = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbDisplayType = New System.Windows.Forms.ComboBox()
        Me.btChangeEAN = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.UcCTLStock1 = New ucCTLStock()
        Me.UcDetStockArt1 = New ucDetStockArt()
        Me.btMissedSale = New System.Windows.Forms.Button()
        Me.DSZoomStock = New C1.Data.C1DataSet()
        Me.dvZoomStock = New C1.Data.C1DataView()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.DSZoomStock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        Me.tTip.SetToolTip(Me.btCancel, resources.GetString("btCancel.ToolTip"))
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        Me.btPrint.Name = "btPrint"
        '
        'lblMag
        '
        Me.lblMag.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.lblMag, "lblMag")
        Me.lblMag.Name = "lblMag"
        '
        'C1Sizer1
        '
        Me.C1Sizer1.AllowDrop = True
        Me.C1Sizer1.Controls.Add(Me.btChangeGrouping)
        Me.C1Sizer1.Controls.Add(Me.btVenteUseCode)
        Me.C1Sizer1.Controls.Add(Me.Label1)
        Me.C1Sizer1.Controls.Add(Me.cbDisplayType)
        Me.C1Sizer1.Controls.Add(Me.btChangeEAN)
        Me.C1Sizer1.Controls.Add(Me.btOK)
        Me.C1Sizer1.Controls.Add(Me.btPrint)
        Me.C1Sizer1.Controls.Add(Me.lblMag)
        Me.C1Sizer1.Controls.Add(Me.UcCTLStock1)
        Me.C1Sizer1.Controls.Add(Me.UcDetStockArt1)
        Me.C1Sizer1.Controls.Add(Me.btCancel)
        Me.C1Sizer1.Controls.Add(Me.btMissedSale)
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.GridDefinition = resources.GetString("C1Sizer1.GridDefinition")
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.SplitterWidth = 1
        Me.C1Sizer1.TabStop = False
        '
        'btChangeGrouping
        '
        resources.ApplyResources(Me.btChangeGrouping, "btChangeGrouping")
        Me.btChangeGrouping.Name = "btChangeGrouping"
        '
        'btVenteUseCode
        '
        resources.ApplyResources(Me.btVenteUseCode, "btVenteUseCode")
        Me.btVenteUseCode.Name = "btVenteUseCode"
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cbDisplayType
        '
        Me.cbDisplayType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbDisplayType, "cbDisplayType")
        Me.cbDisplayType.Name = "cbDisplayType"
        '
        'btChangeEAN
        '
        resources.ApplyResources(Me.btChangeEAN, "btChangeEAN")
        Me.btChangeEAN.Name = "btChangeEAN"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        Me.tTip.SetToolTip(Me.btOK, resources.GetString("btOK.ToolTip"))
        '
        'UcCTLStock1
        '
        resources.ApplyResources(Me.UcCTLStock1, "UcCTLStock1")
        Me.UcCTLStock1.Name = "UcCTLStock1"
        '
        'UcDetStockArt1
        '
        resources.ApplyResources(Me.UcDetStockArt1, "UcDetStockArt1")
        Me.UcDetStockArt1.Name = "UcDetStockArt1"
        '
        'btMissedSale
        '
        resources.ApplyResources(Me.btMissedSale, "btMissedSale")
        Me.btMissedSale.Name = "btMissedSale"
        Me.tTip.SetToolTip(Me.btMissedSale, resources.GetString("btMissedSale.ToolTip"))
        '
        'DSZoomStock
        '
        Me.DSZoomStock.BindingContextCtrl = Me
        Me.DSZoomStock.DataLibrary = "slDataLibrary"
        Me.DSZoomStock.DataLibraryUrl = ""
        Me.DSZoomStock.DataSetDef = "DSZoomStock"
        Me.DSZoomStock.FillOnRequest = False
        Me.DSZoomStock.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSZoomStock.Name = "DSZoomStock"
        Me.DSZoomStock.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSZoomStock.SchemaDef = Nothing
        '
        'dvZoomStock
        '
        Me.dvZoomStock.AllowAddNew = False
        Me.dvZoomStock.AllowDelete = False
        Me.dvZoomStock.BindingContextCtrl = Me
        Me.dvZoomStock.DataSet = Me.DSZoomStock
        Me.dvZoomStock.Sort = "idMod, idArt, idMag"
        Me.dvZoomStock.TableName = ""
        Me.dvZoomStock.TableViewName = "ZoomStock"
        '
        'frmStockConsult
        '
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.DarkGray
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.C1Sizer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.Name = "frmStockConsult"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.DSZoomStock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btPrint As System.Windows.Forms.Button
    Friend WithEvents lblMag As System.Windows.Forms.Label
    Friend WithEvents UcCTLStock1 As ucCTLStock
    Friend WithEvents UcDetStockArt1 As ucDetStockArt
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents DSZoomStock As C1.Data.C1DataSet
    Friend WithEvents dvZoomStock As C1.Data.C1DataView
    Friend WithEvents btChangeEAN As System.Windows.Forms.Button
    Protected Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btVenteUseCode As System.Windows.Forms.Button
    Friend WithEvents btMissedSale As System.Windows.Forms.Button
    Friend WithEvents btChangeGrouping As System.Windows.Forms.Button
    Protected Friend WithEvents cbDisplayType As System.Windows.Forms.ComboBox
End Class
