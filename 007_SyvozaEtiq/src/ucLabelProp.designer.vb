<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucLabelProp
    Inherits Syvoza.Etiq.ucCtrlProp

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents btChangeFont As System.Windows.Forms.Button
    Friend WithEvents lblFontName As System.Windows.Forms.Label
    Friend WithEvents lblFontSize As System.Windows.Forms.Label
    Friend WithEvents lblFontStyle As System.Windows.Forms.Label
    Friend WithEvents rbLeft As System.Windows.Forms.RadioButton
    Friend WithEvents rbCenter As System.Windows.Forms.RadioButton
    Friend WithEvents rbRight As System.Windows.Forms.RadioButton
    Protected Friend WithEvents chkBorder As System.Windows.Forms.CheckBox
    Protected Friend WithEvents gbFont As System.Windows.Forms.GroupBox
    Protected Friend WithEvents tbTexte As C1.Win.C1Input.C1TextBox
    Protected Friend WithEvents btColor As System.Windows.Forms.Button
    Friend WithEvents lblTexte As System.Windows.Forms.Label
    Protected Friend WithEvents gbAlign As System.Windows.Forms.GroupBox
    Friend WithEvents dlgFont As System.Windows.Forms.FontDialog
    Friend WithEvents dlgColor As System.Windows.Forms.ColorDialog
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucLabelProp))
        Me.dlgFont = New System.Windows.Forms.FontDialog()
        Me.btChangeFont = New System.Windows.Forms.Button()
        Me.lblFontName = New System.Windows.Forms.Label()
        Me.lblFontSize = New System.Windows.Forms.Label()
        Me.lblFontStyle = New System.Windows.Forms.Label()
        Me.chkBorder = New System.Windows.Forms.CheckBox()
        Me.btColor = New System.Windows.Forms.Button()
        Me.gbFont = New System.Windows.Forms.GroupBox()
        Me.tbTexte = New C1.Win.C1Input.C1TextBox()
        Me.gbAlign = New System.Windows.Forms.GroupBox()
        Me.rbRight = New System.Windows.Forms.RadioButton()
        Me.rbCenter = New System.Windows.Forms.RadioButton()
        Me.rbLeft = New System.Windows.Forms.RadioButton()
        Me.lblTexte = New System.Windows.Forms.Label()
        Me.dlgColor = New System.Windows.Forms.ColorDialog()
        Me.gbFont.SuspendLayout()
        CType(Me.tbTexte, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbAlign.SuspendLayout()
        Me.SuspendLayout()
        '
        'btChangeFont
        '
        resources.ApplyResources(Me.btChangeFont, "btChangeFont")
        Me.btChangeFont.Name = "btChangeFont"
        '
        'lblFontName
        '
        resources.ApplyResources(Me.lblFontName, "lblFontName")
        Me.lblFontName.Name = "lblFontName"
        '
        'lblFontSize
        '
        resources.ApplyResources(Me.lblFontSize, "lblFontSize")
        Me.lblFontSize.Name = "lblFontSize"
        '
        'lblFontStyle
        '
        resources.ApplyResources(Me.lblFontStyle, "lblFontStyle")
        Me.lblFontStyle.Name = "lblFontStyle"
        '
        'chkBorder
        '
        resources.ApplyResources(Me.chkBorder, "chkBorder")
        Me.chkBorder.Name = "chkBorder"
        '
        'btColor
        '
        resources.ApplyResources(Me.btColor, "btColor")
        Me.btColor.Name = "btColor"
        '
        'gbFont
        '
        Me.gbFont.Controls.Add(Me.lblFontName)
        Me.gbFont.Controls.Add(Me.lblFontStyle)
        Me.gbFont.Controls.Add(Me.btChangeFont)
        Me.gbFont.Controls.Add(Me.lblFontSize)
        Me.gbFont.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.gbFont, "gbFont")
        Me.gbFont.Name = "gbFont"
        Me.gbFont.TabStop = False
        '
        'tbTexte
        '
        resources.ApplyResources(Me.tbTexte, "tbTexte")
        Me.tbTexte.Name = "tbTexte"
        '
        'gbAlign
        '
        Me.gbAlign.Controls.Add(Me.rbRight)
        Me.gbAlign.Controls.Add(Me.rbCenter)
        Me.gbAlign.Controls.Add(Me.rbLeft)
        Me.gbAlign.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.gbAlign, "gbAlign")
        Me.gbAlign.Name = "gbAlign"
        Me.gbAlign.TabStop = False
        '
        'rbRight
        '
        resources.ApplyResources(Me.rbRight, "rbRight")
        Me.rbRight.Name = "rbRight"
        '
        'rbCenter
        '
        resources.ApplyResources(Me.rbCenter, "rbCenter")
        Me.rbCenter.Name = "rbCenter"
        '
        'rbLeft
        '
        resources.ApplyResources(Me.rbLeft, "rbLeft")
        Me.rbLeft.Name = "rbLeft"
        '
        'lblTexte
        '
        resources.ApplyResources(Me.lblTexte, "lblTexte")
        Me.lblTexte.Name = "lblTexte"
        '
        'ucLabelProp
        '
        Me.Controls.Add(Me.lblTexte)
        Me.Controls.Add(Me.gbAlign)
        Me.Controls.Add(Me.tbTexte)
        Me.Controls.Add(Me.gbFont)
        Me.Controls.Add(Me.chkBorder)
        Me.Controls.Add(Me.btColor)
        Me.Name = "ucLabelProp"
        Me.Controls.SetChildIndex(Me.btColor, 0)
        Me.Controls.SetChildIndex(Me.chkBorder, 0)
        Me.Controls.SetChildIndex(Me.gbFont, 0)
        Me.Controls.SetChildIndex(Me.tbTexte, 0)
        Me.Controls.SetChildIndex(Me.gbAlign, 0)
        Me.Controls.SetChildIndex(Me.lblTexte, 0)
        Me.gbFont.ResumeLayout(False)
        CType(Me.tbTexte, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbAlign.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
