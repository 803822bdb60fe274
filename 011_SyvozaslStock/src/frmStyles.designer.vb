<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStyles
    Inherits Syvoza.slBase.frmBaseDlg

    'Conteneur pour les composants. Une déclaration requise par le Concepteur Windows Forms.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btDisplay As System.Windows.Forms.Button
    Friend WithEvents tbStyle As System.Windows.Forms.TextBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pGrid As System.Windows.Forms.PropertyGrid
    Friend WithEvents flex As C1.Win.C1FlexGrid.C1FlexGrid
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStyles))
        Me.pGrid = New System.Windows.Forms.PropertyGrid
        Me.flex = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.cbStyles = New System.Windows.Forms.ComboBox
        Me.btCancel = New System.Windows.Forms.Button
        Me.btOK = New System.Windows.Forms.Button
        Me.btDefault = New System.Windows.Forms.Button
        Me.btDisplay = New System.Windows.Forms.Button
        Me.tbStyle = New System.Windows.Forms.TextBox
        CType(Me.flex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pGrid
        '
        Me.pGrid.CommandsBackColor = System.Drawing.Color.White
        Me.pGrid.LineColor = System.Drawing.SystemColors.ScrollBar
        resources.ApplyResources(Me.pGrid, "pGrid")
        Me.pGrid.Name = "pGrid"
        Me.pGrid.PropertySort = System.Windows.Forms.PropertySort.Alphabetical
        Me.pGrid.ToolbarVisible = False
        '
        'flex
        '
        resources.ApplyResources(Me.flex, "flex")
        Me.flex.Cursor = System.Windows.Forms.Cursors.Default
        Me.flex.Name = "flex"
        Me.flex.Rows.DefaultSize = 17
        Me.flex.StyleInfo = resources.GetString("flex.StyleInfo")
        Me.flex.Tree.LineColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.flex.Tree.NodeImageCollapsed = CType(resources.GetObject("flex.Tree.NodeImageCollapsed"), System.Drawing.Image)
        Me.flex.Tree.NodeImageExpanded = CType(resources.GetObject("flex.Tree.NodeImageExpanded"), System.Drawing.Image)
        '
        'cbStyles
        '
        resources.ApplyResources(Me.cbStyles, "cbStyles")
        Me.cbStyles.Name = "cbStyles"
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
        'btDefault
        '
        resources.ApplyResources(Me.btDefault, "btDefault")
        Me.btDefault.Name = "btDefault"
        '
        'btDisplay
        '
        resources.ApplyResources(Me.btDisplay, "btDisplay")
        Me.btDisplay.Name = "btDisplay"
        '
        'tbStyle
        '
        resources.ApplyResources(Me.tbStyle, "tbStyle")
        Me.tbStyle.Name = "tbStyle"
        Me.tbStyle.ReadOnly = True
        '
        'frmStyles
        '
        Me.BackgroundColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.tbStyle)
        Me.Controls.Add(Me.btDisplay)
        Me.Controls.Add(Me.btDefault)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.cbStyles)
        Me.Controls.Add(Me.flex)
        Me.Controls.Add(Me.pGrid)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmStyles"
        CType(Me.flex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbStyles As System.Windows.Forms.ComboBox
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btDefault As System.Windows.Forms.Button
End Class
