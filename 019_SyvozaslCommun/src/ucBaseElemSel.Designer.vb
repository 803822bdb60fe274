<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucBaseElemSel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not components Is Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Protected Friend WithEvents lblElem As System.Windows.Forms.Label
    Protected Friend WithEvents btSelectElem As System.Windows.Forms.Button
    Protected Friend WithEvents cbElem As System.Windows.Forms.ComboBox
    Protected Friend WithEvents tTip As System.Windows.Forms.ToolTip

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucBaseElemSel))
        Me.cbElem = New System.Windows.Forms.ComboBox()
        Me.lblElem = New System.Windows.Forms.Label()
        Me.btSelectElem = New System.Windows.Forms.Button()
        Me.tTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'cbElem
        '
        Me.cbElem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbElem, "cbElem")
        Me.cbElem.Name = "cbElem"
        '
        'lblElem
        '
        resources.ApplyResources(Me.lblElem, "lblElem")
        Me.lblElem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblElem.Name = "lblElem"
        '
        'btSelectElem
        '
        resources.ApplyResources(Me.btSelectElem, "btSelectElem")
        Me.btSelectElem.Name = "btSelectElem"
        '
        'tTip
        '
        Me.tTip.IsBalloon = True
        Me.tTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.tTip.ToolTipTitle = "Elems en cours"
        '
        'ucBaseElemSel
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cbElem)
        Me.Controls.Add(Me.lblElem)
        Me.Controls.Add(Me.btSelectElem)
        Me.Name = "ucBaseElemSel"
        Me.ResumeLayout(False)

    End Sub

End Class
