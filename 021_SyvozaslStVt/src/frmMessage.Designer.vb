<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMessage
    Inherits Syvoza.slBaseGrid.frmBaseRech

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

    Friend WithEvents tbMessage As System.Windows.Forms.TextBox
    Friend WithEvents btAnswer As System.Windows.Forms.Button
    Friend WithEvents btShowPreviousMsg As System.Windows.Forms.Button
    Friend WithEvents btNew As System.Windows.Forms.Button
    Friend WithEvents btDelete As System.Windows.Forms.Button
    Friend WithEvents chkAutoMarkRead As System.Windows.Forms.CheckBox
    Friend WithEvents btPrintMessage As System.Windows.Forms.Button
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMessage))
        Me.tbMessage = New System.Windows.Forms.TextBox
        Me.btAnswer = New System.Windows.Forms.Button
        Me.btShowPreviousMsg = New System.Windows.Forms.Button
        Me.btNew = New System.Windows.Forms.Button
        Me.btDelete = New System.Windows.Forms.Button
        Me.btPrintMessage = New System.Windows.Forms.Button
        Me.chkAutoMarkRead = New System.Windows.Forms.CheckBox
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'elemSel
        '
        resources.ApplyResources(Me.elemSel, "elemSel")
        '
        'lblNoResult
        '
        resources.ApplyResources(Me.lblNoResult, "lblNoResult")
        '
        'btSearch
        '
        resources.ApplyResources(Me.btSearch, "btSearch")
        '
        'gbResult
        '
        resources.ApplyResources(Me.gbResult, "gbResult")
        '
        'fgResult
        '
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        resources.ApplyResources(Me.fgResult, "fgResult")
        Me.fgResult.StyleInfo = resources.GetString("fgResult.StyleInfo")
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.chkAutoMarkRead)
        Me.szDialog.Controls.Add(Me.btPrintMessage)
        Me.szDialog.Controls.Add(Me.btDelete)
        Me.szDialog.Controls.Add(Me.btAnswer)
        Me.szDialog.Controls.Add(Me.btShowPreviousMsg)
        Me.szDialog.Controls.Add(Me.btNew)
        Me.szDialog.Controls.Add(Me.tbMessage)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.tbMessage, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btNew, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btShowPreviousMsg, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btAnswer, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btDelete, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrintMessage, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkAutoMarkRead, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 430)
        Me.C1StatusBar1.Size = New System.Drawing.Size(662, 23)
        '
        'tbMessage
        '
        resources.ApplyResources(Me.tbMessage, "tbMessage")
        Me.tbMessage.Name = "tbMessage"
        Me.tbMessage.ReadOnly = True
        '
        'btAnswer
        '
        resources.ApplyResources(Me.btAnswer, "btAnswer")
        Me.btAnswer.Name = "btAnswer"
        '
        'btShowPreviousMsg
        '
        resources.ApplyResources(Me.btShowPreviousMsg, "btShowPreviousMsg")
        Me.btShowPreviousMsg.Name = "btShowPreviousMsg"
        '
        'btNew
        '
        resources.ApplyResources(Me.btNew, "btNew")
        Me.btNew.Name = "btNew"
        '
        'btDelete
        '
        resources.ApplyResources(Me.btDelete, "btDelete")
        Me.btDelete.Name = "btDelete"
        '
        'btPrintMessage
        '
        resources.ApplyResources(Me.btPrintMessage, "btPrintMessage")
        Me.btPrintMessage.Name = "btPrintMessage"
        '
        'chkAutoMarkRead
        '
        resources.ApplyResources(Me.chkAutoMarkRead, "chkAutoMarkRead")
        Me.chkAutoMarkRead.Name = "chkAutoMarkRead"
        Me.chkAutoMarkRead.UseVisualStyleBackColor = True
        '
        'frmMessage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoSearch = True
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(164, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.Name = "frmMessage"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Black
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
