<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatBase
    Inherits Syvoza.slBaseGrid.frmBaseRech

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatBase))
        Me.ucDateSel = New Syvoza.slCommun.ucDateRange()
        Me.lblOption = New System.Windows.Forms.Label()
        Me.cbOption = New System.Windows.Forms.ComboBox()
        Me.lblFiltre = New System.Windows.Forms.Label()
        Me.cbFiltre = New System.Windows.Forms.ComboBox()
        Me.lblNombre = New System.Windows.Forms.Label()
        Me.nudNombre = New System.Windows.Forms.NumericUpDown()
        Me.btAction = New System.Windows.Forms.Button()
        CType(Me.nudNombre, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.ucDateSel)
        Me.szDialog.Controls.Add(Me.lblOption)
        Me.szDialog.Controls.Add(Me.cbOption)
        Me.szDialog.Controls.Add(Me.lblFiltre)
        Me.szDialog.Controls.Add(Me.cbFiltre)
        Me.szDialog.Controls.Add(Me.lblNombre)
        Me.szDialog.Controls.Add(Me.nudNombre)
        Me.szDialog.Controls.Add(Me.btAction)
        '
        'gbResult
        '
        resources.ApplyResources(Me.gbResult, "gbResult")
        '
        'ucDateSel
        '
        resources.ApplyResources(Me.ucDateSel, "ucDateSel")
        Me.ucDateSel.Name = "ucDateSel"
        Me.ucDateSel.TitleBold = False
        Me.ucDateSel.TitleText = "&Période:"
        '
        'lblOption
        '
        resources.ApplyResources(Me.lblOption, "lblOption")
        Me.lblOption.Name = "lblOption"
        '
        'cbOption
        '
        Me.cbOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbOption, "cbOption")
        Me.cbOption.Name = "cbOption"
        '
        'lblFiltre
        '
        resources.ApplyResources(Me.lblFiltre, "lblFiltre")
        Me.lblFiltre.Name = "lblFiltre"
        '
        'cbFiltre
        '
        Me.cbFiltre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbFiltre, "cbFiltre")
        Me.cbFiltre.Name = "cbFiltre"
        '
        'lblNombre
        '
        resources.ApplyResources(Me.lblNombre, "lblNombre")
        Me.lblNombre.Name = "lblNombre"
        '
        'nudNombre
        '
        resources.ApplyResources(Me.nudNombre, "nudNombre")
        Me.nudNombre.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudNombre.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudNombre.Value = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudNombre.Name = "nudNombre"
        '
        'btAction
        '
        resources.ApplyResources(Me.btAction, "btAction")
        Me.btAction.Name = "btAction"
        Me.btAction.UseVisualStyleBackColor = True
        '
        'frmStatBase
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmStatBase"
        CType(Me.nudNombre, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
        ' The sizer binds its children to its grid once the form has its size.
        Me.szDialog.GridDefinition = "100:False:False;" & Global.Microsoft.VisualBasic.ChrW(9) & "100:False:False;"
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

    End Sub
    Protected Friend WithEvents ucDateSel As Syvoza.slCommun.ucDateRange
    Protected Friend WithEvents lblOption As System.Windows.Forms.Label
    Protected Friend WithEvents cbOption As System.Windows.Forms.ComboBox
    Protected Friend WithEvents lblFiltre As System.Windows.Forms.Label
    Protected Friend WithEvents cbFiltre As System.Windows.Forms.ComboBox
    Protected Friend WithEvents lblNombre As System.Windows.Forms.Label
    Protected Friend WithEvents nudNombre As System.Windows.Forms.NumericUpDown
    Protected Friend WithEvents btAction As System.Windows.Forms.Button
End Class
