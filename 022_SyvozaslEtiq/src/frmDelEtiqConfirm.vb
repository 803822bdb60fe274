' Confirmation dialog whose message text depends on the flag passed to ShowDialog. After it
' closes, the caller can read OnlyMyPoste, and the checkbox state is saved and restored through
' the shared dialog option manager.
Imports Syvoza.slBase

Public Class frmDelEtiqConfirm

    ''' <summary>
    ''' The message is set before calling the base ShowDialog, because that call blocks until the
    ''' form closes.
    ''' </summary>
    Overloads Function ShowDialog(isColis As Boolean) As DialogResult
        If isColis Then
            lblMessage.Text = My.Resources.VoulezVousViderLaListeDesEtiquettesColisÀImprimerPourLesMagasinsSélectionnés
        Else
            lblMessage.Text = My.Resources.TxtVoulezVousViderLaListeDesEtiquettesAImprimerPourLes
        End If
        Return MyBase.ShowDialog()
    End Function

    Public ReadOnly Property OnlyMyPoste As Boolean
        Get
            Return chkOnlyMyPoste.Checked
        End Get
    End Property

    Protected Overrides Sub SaveDialogOptions()
        MyBase.SaveDialogOptions()
        slBase.defs.gDialogOptMgr.SetOption(Me, chkOnlyMyPoste)
    End Sub
    Protected Overrides Sub LoadDialogOptions()
        MyBase.LoadDialogOptions()
        slBase.defs.gDialogOptMgr.GetOption(Me, chkOnlyMyPoste, False)
    End Sub
End Class
