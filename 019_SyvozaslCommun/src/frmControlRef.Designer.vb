<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmControlRef
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmControlRef))
        Me.neText = New C1.Win.C1Input.C1NumericEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbEch1 = New C1.Win.C1Input.C1NumericEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.C1List = New C1.Win.C1List.C1List()
        Me.C1PrintDocument = New C1.C1Preview.C1PrintDocument()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.tbInteger = New C1.Win.C1Input.C1NumericEdit()
        Me.Label = New System.Windows.Forms.Label()
        CType(Me.neText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbEch1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1List, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbInteger, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'neText
        '
        resources.ApplyResources(Me.neText, "neText")
        Me.neText.Name = "neText"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'tbEch1
        '
        Me.tbEch1.ErrorInfo.ErrorAction = C1.Win.C1Input.ErrorActionEnum.ResetValue
        Me.tbEch1.ErrorInfo.ErrorMessage = resources.GetString("tbEch1.ErrorInfo.ErrorMessage")
        Me.tbEch1.ErrorInfo.ErrorMessageCaption = resources.GetString("tbEch1.ErrorInfo.ErrorMessageCaption")
        Me.tbEch1.ErrorInfo.ValueOnError = resources.GetObject("tbEch1.ErrorInfo.ValueOnError")
        resources.ApplyResources(Me.tbEch1, "tbEch1")
        Me.tbEch1.Name = "tbEch1"
        Me.tbEch1.PostValidation.Intervals.AddRange(New C1.Win.C1Input.ValueInterval() {CType(resources.GetObject("tbEch1.PostValidation.Intervals"), C1.Win.C1Input.ValueInterval)})
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'C1List
        '
        Me.C1List.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.C1List.CaptionHeight = 17
        Me.C1List.ColumnCaptionHeight = 17
        Me.C1List.ColumnFooterHeight = 17
        Me.C1List.DeadAreaBackColor = System.Drawing.SystemColors.ControlDark
        Me.C1List.Images.Add(CType(resources.GetObject("C1List.Images"), System.Drawing.Image))
        Me.C1List.ItemHeight = 15
        resources.ApplyResources(Me.C1List, "C1List")
        Me.C1List.MatchEntryTimeout = CType(2000, Long)
        Me.C1List.Name = "C1List"
        Me.C1List.RowDivider.Style = C1.Win.C1List.LineStyleEnum.None
        Me.C1List.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.C1List.PropBag = resources.GetString("C1List.PropBag")
        '
        'C1PrintDocument
        '
        Me.C1PrintDocument.DocumentInfo.Creator = "C1Reports Engine version 2.6.20103.54202"
        Me.C1PrintDocument.PageLayouts.Default.PageSettings = New C1.C1Preview.C1PageSettings(False, "822.834645669291inhs", "1169.29133858268inhs", "100inhs", "100inhs", "100inhs", "100inhs", System.Drawing.Printing.PaperSourceKind.Upper, 0, Nothing, System.Drawing.Printing.PrinterResolutionKind.Custom, 600, 600)
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'tbInteger
        '
        resources.ApplyResources(Me.tbInteger, "tbInteger")
        Me.tbInteger.Name = "tbInteger"
        '
        'Label
        '
        resources.ApplyResources(Me.Label, "Label")
        Me.Label.Name = "Label"
        '
        'frmControlRef
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label)
        Me.Controls.Add(Me.tbInteger)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.C1List)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbEch1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.neText)
        Me.Name = "frmControlRef"
        CType(Me.neText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbEch1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1List, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbInteger, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents neText As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents tbEch1 As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents C1List As C1.Win.C1List.C1List
    Friend WithEvents C1PrintDocument As C1.C1Preview.C1PrintDocument
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents tbInteger As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents Label As System.Windows.Forms.Label
End Class
