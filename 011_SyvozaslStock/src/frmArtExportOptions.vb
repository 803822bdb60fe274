' Export options dialog that exposes the chosen file and two stock flags to its caller. Checkbox
' states persist through gDialogOptMgr, defaulting to unchecked. ExportStockMag counts only when
' ExportStock is checked.
Imports Syvoza.slBase.defs

Public Class frmArtExportOptions
    Inherits slBase.frmBaseDlg


    Friend ReadOnly Property ExportFileName() As String
        Get
            Return ucExportFile.FileName
        End Get
    End Property

    Friend ReadOnly Property ExportStock() As Boolean
        Get
            Return chkExportStock.Checked
        End Get
    End Property

    Friend ReadOnly Property ExportStockMag() As Boolean
        Get
            ' Requires both boxes, so a leftover checked chkExportStockMag is ignored once
            ' chkExportStock is cleared.
            Return chkExportStock.Checked And chkExportStockMag.Checked
        End Get
    End Property


#Region "Dialog options"
    Protected Overrides Sub SaveDialogOptions()
        gDialogOptMgr.SetOption(Me, chkExportStock)
        gDialogOptMgr.SetOption(Me, chkExportStockMag)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        gDialogOptMgr.GetOption(Me, chkExportStock, False)
        gDialogOptMgr.GetOption(Me, chkExportStockMag, False)
    End Sub
#End Region

    Private Sub chkExportStock_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExportStock.CheckedChanged
        ' Only greys the dependent box; its checked state is kept.
        chkExportStockMag.Enabled = chkExportStock.Checked
    End Sub
End Class
