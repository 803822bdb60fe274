Partial Class frmCombo
    Inherits Syvoza.slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCombo))
        Me.lblText = New System.Windows.Forms.Label()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.cbList = New Syvoza.slCommun.cListAutoComplete(Me.components)
        CType(Me.cbList,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'lblText
        '
        resources.ApplyResources(Me.lblText, "lblText")
        Me.lblText.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblText.Name = "lblText"
        '
        'btCancel
        '
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Name = "btCancel"
        '
        'btOK
        '
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.Name = "btOK"
        '
        'cbList
        '
        Me.cbList.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        resources.ApplyResources(Me.cbList, "cbList")
        Me.cbList.AutoCompletion = true
        Me.cbList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cbList.CaptionHeight = 17
        Me.cbList.CaptionVisible = false
        Me.cbList.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cbList.ColumnCaptionHeight = 17
        Me.cbList.ColumnFooterHeight = 17
        Me.cbList.ColumnHeaders = false
        Me.cbList.ComboStyle = C1.Win.C1List.ComboStyleEnum.DropdownList
        Me.cbList.ContentHeight = 15
        Me.cbList.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.cbList.EditorBackColor = System.Drawing.SystemColors.Window
        Me.cbList.EditorFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cbList.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me.cbList.EditorHeight = 15
        Me.cbList.ExtCol = ""
        Me.cbList.ExtendRightColumn = true
        Me.cbList.Images.Add(CType(resources.GetObject("cbList.Images"),System.Drawing.Image))
        Me.cbList.ItemHeight = 15
        Me.cbList.LimitToList = true
        Me.cbList.MatchEntryTimeout = CType(2000,Long)
        Me.cbList.MaxDropDownItems = CType(5,Short)
        Me.cbList.MaxLength = 32767
        Me.cbList.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.cbList.Name = "cbList"
        Me.cbList.RowDivider.Color = System.Drawing.Color.Empty
        Me.cbList.RowDivider.Style = C1.Win.C1List.LineStyleEnum.None
        Me.cbList.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.cbList.RowTracking = false
        Me.cbList.SuperBack = true
        Me.cbList.PropBag = resources.GetString("cbList.PropBag")
        '
        'frmCombo
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(192,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.CancelButton = Me.btCancel
        Me.ControlBox = false
        Me.Controls.Add(Me.cbList)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.lblText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.KeepDialogPosition = false
        Me.Name = "frmCombo"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2013
        CType(Me.cbList,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Protected Friend WithEvents lblText As System.Windows.Forms.Label
    Protected Friend WithEvents btCancel As System.Windows.Forms.Button
    Protected Friend WithEvents btOK As System.Windows.Forms.Button
    Protected Friend WithEvents cbList As Syvoza.slCommun.cListAutoComplete

End Class
