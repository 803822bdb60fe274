<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSMSBatchList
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSMSBatchList))
        Me.ucSendDate = New Syvoza.slCommun.ucDateRange()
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
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.ucSendDate)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucSendDate, 0)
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
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 407)
        Me.C1StatusBar1.Size = New System.Drawing.Size(632, 23)
        '
        'ucSendDate
        '
        Me.ucSendDate.IsReadOnly = False
        Me.ucSendDate.IsValid = True
        resources.ApplyResources(Me.ucSendDate, "ucSendDate")
        Me.ucSendDate.Name = "ucSendDate"
        Me.ucSendDate.TitleBold = False
        Me.ucSendDate.TitleText = "&Période d'envoi:"
        '
        'frmSMSBatchList
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "frmSMSBatchList"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ucSendDate As Syvoza.slCommun.ucDateRange


End Class
