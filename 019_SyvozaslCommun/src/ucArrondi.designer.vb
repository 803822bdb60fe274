<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucArrondi
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents cbSens As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cbType As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tbUnite As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents gbArrondi As System.Windows.Forms.GroupBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucArrondi))
        Me.gbArrondi = New System.Windows.Forms.GroupBox()
        Me.tbUnite = New C1.Win.C1Input.C1NumericEdit()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.cbSens = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbType = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbArrondi.SuspendLayout()
        CType(Me.tbUnite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbArrondi
        '
        Me.gbArrondi.Controls.Add(Me.tbUnite)
        Me.gbArrondi.Controls.Add(Me.Label23)
        Me.gbArrondi.Controls.Add(Me.cbSens)
        Me.gbArrondi.Controls.Add(Me.Label11)
        Me.gbArrondi.Controls.Add(Me.cbType)
        Me.gbArrondi.Controls.Add(Me.Label10)
        Me.gbArrondi.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbArrondi, "gbArrondi")
        Me.gbArrondi.Name = "gbArrondi"
        Me.gbArrondi.TabStop = False
        '
        'tbUnite
        '
        resources.ApplyResources(Me.tbUnite, "tbUnite")
        Me.tbUnite.ErrorInfo.ErrorMessage = resources.GetString("tbUnite.ErrorInfo.ErrorMessage")
        Me.tbUnite.ErrorInfo.ErrorMessageCaption = resources.GetString("tbUnite.ErrorInfo.ErrorMessageCaption")
        Me.tbUnite.ErrorInfo.ValueOnError = resources.GetObject("tbUnite.ErrorInfo.ValueOnError")
        Me.tbUnite.Name = "tbUnite"
        Me.tbUnite.NumericInputKeys = CType(0, C1.Win.C1Input.NumericInputKeyFlags)
        Me.tbUnite.PostValidation.ErrorMessage = resources.GetString("tbUnite.PostValidation.ErrorMessage")
        Me.tbUnite.PostValidation.Inherit = CType(resources.GetObject("tbUnite.PostValidation.Inherit"), C1.Win.C1Input.PostValidationInheritFlags)
        Me.tbUnite.PostValidation.Intervals.AddRange(New C1.Win.C1Input.ValueInterval() {CType(resources.GetObject("tbUnite.PostValidation.Intervals"), C1.Win.C1Input.ValueInterval)})
        '
        'Label23
        '
        Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'cbSens
        '
        Me.cbSens.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbSens, "cbSens")
        Me.cbSens.Name = "cbSens"
        Me.ToolTip1.SetToolTip(Me.cbSens, resources.GetString("cbSens.ToolTip"))
        '
        'Label11
        '
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'cbType
        '
        Me.cbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbType, "cbType")
        Me.cbType.Name = "cbType"
        Me.ToolTip1.SetToolTip(Me.cbType, resources.GetString("cbType.ToolTip"))
        '
        'Label10
        '
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Calcul de l'arrondi"
        '
        'ucArrondi
        '
        Me.Controls.Add(Me.gbArrondi)
        Me.Name = "ucArrondi"
        resources.ApplyResources(Me, "$this")
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.gbArrondi.ResumeLayout(False)
        CType(Me.tbUnite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
