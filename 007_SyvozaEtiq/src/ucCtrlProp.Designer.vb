Partial Public Class ucCtrlProp
    Inherits ucProp

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbWidth As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbHeight As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbTop As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbLeft As C1.Win.C1Input.C1TextBox
    Friend WithEvents gbPosition As System.Windows.Forms.GroupBox
    Protected Friend WithEvents tt As System.Windows.Forms.ToolTip
    Friend WithEvents lblWidth As System.Windows.Forms.Label
    Friend WithEvents lblHeight As System.Windows.Forms.Label
    Friend WithEvents lblTop As System.Windows.Forms.Label
    Friend WithEvents lblRight As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucCtrlProp))
        Me.lblWidth = New System.Windows.Forms.Label
        Me.gbPosition = New System.Windows.Forms.GroupBox
        Me.tbHeight = New C1.Win.C1Input.C1TextBox
        Me.lblHeight = New System.Windows.Forms.Label
        Me.tbWidth = New C1.Win.C1Input.C1TextBox
        Me.tbTop = New C1.Win.C1Input.C1TextBox
        Me.lblTop = New System.Windows.Forms.Label
        Me.tbLeft = New C1.Win.C1Input.C1TextBox
        Me.lblRight = New System.Windows.Forms.Label
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbPosition.SuspendLayout()
        CType(Me.tbHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblWidth
        '
        resources.ApplyResources(Me.lblWidth, "lblWidth")
        Me.lblWidth.Name = "lblWidth"
        '
        'gbPosition
        '
        Me.gbPosition.Controls.Add(Me.tbHeight)
        Me.gbPosition.Controls.Add(Me.lblHeight)
        Me.gbPosition.Controls.Add(Me.tbWidth)
        Me.gbPosition.Controls.Add(Me.lblWidth)
        Me.gbPosition.Controls.Add(Me.tbTop)
        Me.gbPosition.Controls.Add(Me.lblTop)
        Me.gbPosition.Controls.Add(Me.tbLeft)
        Me.gbPosition.Controls.Add(Me.lblRight)
        Me.gbPosition.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.gbPosition, "gbPosition")
        Me.gbPosition.Name = "gbPosition"
        Me.gbPosition.TabStop = False
        '
        'tbHeight
        '
        resources.ApplyResources(Me.tbHeight, "tbHeight")
        Me.tbHeight.DataType = GetType(Decimal)
        Me.tbHeight.ErrorInfo.ErrorMessage = resources.GetString("tbHeight.ErrorInfo.ErrorMessage")
        Me.tbHeight.ErrorInfo.ErrorMessageCaption = resources.GetString("tbHeight.ErrorInfo.ErrorMessageCaption")
        Me.tbHeight.Name = "tbHeight"
        Me.tbHeight.PostValidation.Intervals.AddRange(New C1.Win.C1Input.ValueInterval() {CType(resources.GetObject("tbHeight.PostValidation.Intervals"), C1.Win.C1Input.ValueInterval)})
        Me.tbHeight.Tag = Nothing
        '
        'lblHeight
        '
        resources.ApplyResources(Me.lblHeight, "lblHeight")
        Me.lblHeight.Name = "lblHeight"
        '
        'tbWidth
        '
        resources.ApplyResources(Me.tbWidth, "tbWidth")
        Me.tbWidth.DataType = GetType(Decimal)
        Me.tbWidth.ErrorInfo.ErrorMessage = resources.GetString("tbWidth.ErrorInfo.ErrorMessage")
        Me.tbWidth.ErrorInfo.ErrorMessageCaption = resources.GetString("tbWidth.ErrorInfo.ErrorMessageCaption")
        Me.tbWidth.Name = "tbWidth"
        Me.tbWidth.PostValidation.Intervals.AddRange(New C1.Win.C1Input.ValueInterval() {CType(resources.GetObject("tbWidth.PostValidation.Intervals"), C1.Win.C1Input.ValueInterval)})
        Me.tbWidth.Tag = Nothing
        '
        'tbTop
        '
        resources.ApplyResources(Me.tbTop, "tbTop")
        Me.tbTop.DataType = GetType(Decimal)
        Me.tbTop.ErrorInfo.ErrorMessage = resources.GetString("tbTop.ErrorInfo.ErrorMessage")
        Me.tbTop.ErrorInfo.ErrorMessageCaption = resources.GetString("tbTop.ErrorInfo.ErrorMessageCaption")
        Me.tbTop.Name = "tbTop"
        Me.tbTop.PostValidation.Intervals.AddRange(New C1.Win.C1Input.ValueInterval() {CType(resources.GetObject("tbTop.PostValidation.Intervals"), C1.Win.C1Input.ValueInterval)})
        Me.tbTop.Tag = Nothing
        '
        'lblTop
        '
        resources.ApplyResources(Me.lblTop, "lblTop")
        Me.lblTop.Name = "lblTop"
        '
        'tbLeft
        '
        resources.ApplyResources(Me.tbLeft, "tbLeft")
        Me.tbLeft.DataType = GetType(Decimal)
        Me.tbLeft.ErrorInfo.ErrorMessage = resources.GetString("tbLeft.ErrorInfo.ErrorMessage")
        Me.tbLeft.ErrorInfo.ErrorMessageCaption = resources.GetString("tbLeft.ErrorInfo.ErrorMessageCaption")
        Me.tbLeft.Name = "tbLeft"
        Me.tbLeft.PostValidation.Intervals.AddRange(New C1.Win.C1Input.ValueInterval() {CType(resources.GetObject("tbLeft.PostValidation.Intervals"), C1.Win.C1Input.ValueInterval)})
        Me.tbLeft.Tag = Nothing
        '
        'lblRight
        '
        resources.ApplyResources(Me.lblRight, "lblRight")
        Me.lblRight.Name = "lblRight"
        '
        'ucCtrlProp
        '
        Me.Controls.Add(Me.gbPosition)
        Me.Name = "ucCtrlProp"
        Me.gbPosition.ResumeLayout(False)
        CType(Me.tbHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
