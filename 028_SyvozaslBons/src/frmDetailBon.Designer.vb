<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDetailBon
    Inherits Syvoza.slBaseGrid.frmBaseGrid

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDetailBon))
        Me.DSBon = New C1.Data.C1DataSet()
        Me.dvBon = New C1.Data.C1DataView()
        Me.gbInfo = New System.Windows.Forms.GroupBox()
        Me.lblTNum = New System.Windows.Forms.Label()
        Me.tbNum = New C1.Win.C1Input.C1TextBox()
        Me.lblNum = New System.Windows.Forms.Label()
        Me.lblTDate = New System.Windows.Forms.Label()
        Me.lblDate = New C1.Win.C1Input.C1Label()
        Me.dtpDate = New C1.Win.C1Input.C1DateEdit()
        Me.lblTSource = New System.Windows.Forms.Label()
        Me.lblSource = New C1.Win.C1Input.C1Label()
        Me.lblTDest = New System.Windows.Forms.Label()
        Me.lblDest = New C1.Win.C1Input.C1Label()
        Me.lblTObs = New System.Windows.Forms.Label()
        Me.tbObs = New C1.Win.C1Input.C1TextBox()
        Me.pbColis = New System.Windows.Forms.PictureBox()
        Me.chkShowCoul = New System.Windows.Forms.CheckBox()
        Me.chkPrint = New System.Windows.Forms.CheckBox()
        Me.btPrintEtiq = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        CType(Me.DSBon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvBon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbInfo.SuspendLayout()
        Me.SuspendLayout()
        resources.ApplyResources(Me, "$this")
        '
        'DSBon
        '
        Me.DSBon.DataLibrary = "slDataLibrary"
        Me.DSBon.DataSetDef = "DSBon"
        Me.DSBon.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        '
        'dvBon
        '
        Me.dvBon.DataSet = Me.DSBon
        Me.dvBon.TableViewName = "DetailBL"
        '
        'gbInfo
        '
        Me.gbInfo.Controls.Add(Me.lblTNum)
        Me.gbInfo.Controls.Add(Me.tbNum)
        Me.gbInfo.Controls.Add(Me.lblNum)
        Me.gbInfo.Controls.Add(Me.lblTObs)
        Me.gbInfo.Controls.Add(Me.tbObs)
        resources.ApplyResources(Me.gbInfo, "gbInfo")
        Me.gbInfo.Name = "gbInfo"
        resources.ApplyResources(Me.lblTNum, "lblTNum")
        Me.lblTNum.Name = "lblTNum"
        resources.ApplyResources(Me.tbNum, "tbNum")
        Me.tbNum.Name = "tbNum"
        resources.ApplyResources(Me.lblNum, "lblNum")
        Me.lblNum.Name = "lblNum"
        resources.ApplyResources(Me.lblTDate, "lblTDate")
        Me.lblTDate.Name = "lblTDate"
        resources.ApplyResources(Me.lblDate, "lblDate")
        Me.lblDate.Name = "lblDate"
        resources.ApplyResources(Me.dtpDate, "dtpDate")
        Me.dtpDate.Name = "dtpDate"
        resources.ApplyResources(Me.lblTSource, "lblTSource")
        Me.lblTSource.Name = "lblTSource"
        resources.ApplyResources(Me.lblSource, "lblSource")
        Me.lblSource.Name = "lblSource"
        resources.ApplyResources(Me.lblTDest, "lblTDest")
        Me.lblTDest.Name = "lblTDest"
        resources.ApplyResources(Me.lblDest, "lblDest")
        Me.lblDest.Name = "lblDest"
        resources.ApplyResources(Me.lblTObs, "lblTObs")
        Me.lblTObs.Name = "lblTObs"
        resources.ApplyResources(Me.tbObs, "tbObs")
        Me.tbObs.Name = "tbObs"
        resources.ApplyResources(Me.pbColis, "pbColis")
        Me.pbColis.Name = "pbColis"
        resources.ApplyResources(Me.chkShowCoul, "chkShowCoul")
        Me.chkShowCoul.Name = "chkShowCoul"
        resources.ApplyResources(Me.chkPrint, "chkPrint")
        Me.chkPrint.Name = "chkPrint"
        resources.ApplyResources(Me.btPrintEtiq, "btPrintEtiq")
        Me.btPrintEtiq.Name = "btPrintEtiq"
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.None
        '
        'frmDetailBon
        '
        Me.szDialog.Controls.Add(Me.gbInfo)
        Me.szDialog.Controls.Add(Me.lblTDate)
        Me.szDialog.Controls.Add(Me.lblDate)
        Me.szDialog.Controls.Add(Me.dtpDate)
        Me.szDialog.Controls.Add(Me.lblTSource)
        Me.szDialog.Controls.Add(Me.lblSource)
        Me.szDialog.Controls.Add(Me.lblTDest)
        Me.szDialog.Controls.Add(Me.lblDest)
        Me.szDialog.Controls.Add(Me.pbColis)
        Me.szDialog.Controls.Add(Me.chkShowCoul)
        Me.szDialog.Controls.Add(Me.chkPrint)
        Me.szDialog.Controls.Add(Me.btPrintEtiq)
        Me.szDialog.Controls.Add(Me.btOK)
        resources.ApplyResources(Me.gbResult, "gbResult")
        resources.ApplyResources(Me.btPrint, "btPrint")
        resources.ApplyResources(Me.btClose, "btClose")
        Me.Name = "frmDetailBon"
        CType(Me.DSBon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvBon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbInfo.ResumeLayout(False)
        Me.gbInfo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Protected Friend WithEvents DSBon As C1.Data.C1DataSet
    Protected Friend WithEvents dvBon As C1.Data.C1DataView
    Protected Friend WithEvents gbInfo As System.Windows.Forms.GroupBox
    Protected Friend WithEvents lblTNum As System.Windows.Forms.Label
    Protected Friend WithEvents tbNum As C1.Win.C1Input.C1TextBox
    Protected Friend WithEvents lblNum As System.Windows.Forms.Label
    Protected Friend WithEvents lblTDate As System.Windows.Forms.Label
    Protected Friend WithEvents lblDate As C1.Win.C1Input.C1Label
    Protected Friend WithEvents dtpDate As C1.Win.C1Input.C1DateEdit
    Protected Friend WithEvents lblTSource As System.Windows.Forms.Label
    Protected Friend WithEvents lblSource As C1.Win.C1Input.C1Label
    Protected Friend WithEvents lblTDest As System.Windows.Forms.Label
    Protected Friend WithEvents lblDest As C1.Win.C1Input.C1Label
    Protected Friend WithEvents lblTObs As System.Windows.Forms.Label
    Protected Friend WithEvents tbObs As C1.Win.C1Input.C1TextBox
    Protected Friend WithEvents pbColis As System.Windows.Forms.PictureBox
    Protected Friend WithEvents chkShowCoul As System.Windows.Forms.CheckBox
    Protected Friend WithEvents chkPrint As System.Windows.Forms.CheckBox
    Protected Friend WithEvents btPrintEtiq As System.Windows.Forms.Button
    Protected Friend WithEvents btOK As System.Windows.Forms.Button
End Class
