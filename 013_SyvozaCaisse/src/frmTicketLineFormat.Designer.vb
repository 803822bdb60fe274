<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTicketLineFormat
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

    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdLeft As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCenter As C1.Win.C1Command.C1Command
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cmdRight As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDblWidth As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDblHeight As C1.Win.C1Command.C1Command
    Friend WithEvents cmdBold As C1.Win.C1Command.C1Command
    Friend WithEvents cmdUnderline As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btCancel As System.Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTicketLineFormat))
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdLeft = New C1.Win.C1Command.C1Command
        Me.cmdCenter = New C1.Win.C1Command.C1Command
        Me.cmdRight = New C1.Win.C1Command.C1Command
        Me.cmdDblWidth = New C1.Win.C1Command.C1Command
        Me.cmdDblHeight = New C1.Win.C1Command.C1Command
        Me.cmdBold = New C1.Win.C1Command.C1Command
        Me.cmdUnderline = New C1.Win.C1Command.C1Command
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.btOK = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btCancel = New System.Windows.Forms.Button
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1ToolBar1
        '
        resources.ApplyResources(Me.C1ToolBar1, "C1ToolBar1")
        Me.C1ToolBar1.BackColor = System.Drawing.Color.Transparent
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink2, Me.C1CommandLink3, Me.C1CommandLink4, Me.C1CommandLink5, Me.C1CommandLink6, Me.C1CommandLink7})
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1ToolBar1.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2003
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdLeft)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCenter)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRight)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDblWidth)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDblHeight)
        Me.C1CommandHolder1.Commands.Add(Me.cmdBold)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnderline)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdLeft
        '
        resources.ApplyResources(Me.cmdLeft, "cmdLeft")
        Me.cmdLeft.ImageIndex = 1
        Me.cmdLeft.Name = "cmdLeft"
        '
        'cmdCenter
        '
        resources.ApplyResources(Me.cmdCenter, "cmdCenter")
        Me.cmdCenter.ImageIndex = 0
        Me.cmdCenter.Name = "cmdCenter"
        '
        'cmdRight
        '
        resources.ApplyResources(Me.cmdRight, "cmdRight")
        Me.cmdRight.ImageIndex = 2
        Me.cmdRight.Name = "cmdRight"
        '
        'cmdDblWidth
        '
        Me.cmdDblWidth.CheckAutoToggle = True
        Me.cmdDblWidth.ImageIndex = 5
        Me.cmdDblWidth.Name = "cmdDblWidth"
        '
        'cmdDblHeight
        '
        Me.cmdDblHeight.CheckAutoToggle = True
        Me.cmdDblHeight.ImageIndex = 6
        Me.cmdDblHeight.Name = "cmdDblHeight"
        '
        'cmdBold
        '
        Me.cmdBold.CheckAutoToggle = True
        Me.cmdBold.ImageIndex = 3
        Me.cmdBold.Name = "cmdBold"
        '
        'cmdUnderline
        '
        Me.cmdUnderline.CheckAutoToggle = True
        Me.cmdUnderline.ImageIndex = 4
        Me.cmdUnderline.Name = "cmdUnderline"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdLeft
        resources.ApplyResources(Me.C1CommandLink1, "C1CommandLink1")
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdCenter
        resources.ApplyResources(Me.C1CommandLink2, "C1CommandLink2")
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdRight
        resources.ApplyResources(Me.C1CommandLink3, "C1CommandLink3")
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdBold
        Me.C1CommandLink4.Delimiter = True
        resources.ApplyResources(Me.C1CommandLink4, "C1CommandLink4")
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdUnderline
        resources.ApplyResources(Me.C1CommandLink5, "C1CommandLink5")
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdDblWidth
        Me.C1CommandLink6.Delimiter = True
        resources.ApplyResources(Me.C1CommandLink6, "C1CommandLink6")
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdDblHeight
        resources.ApplyResources(Me.C1CommandLink7, "C1CommandLink7")
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'frmTicketLineFormat
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.C1ToolBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.HelpIndex = Global.Syvoza.slBase.HelpPage.PdtDescrDlg
        Me.Name = "frmTicketLineFormat"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
