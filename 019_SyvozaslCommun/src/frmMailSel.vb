' Manages an address book in a combo-based selection form, working on a data view and data set
' that the caller assigns to dvMail and DSMail. Add and change open frmMailEdit on a view
' position, with -1 for a new entry, and save through DSMail.Update after OK. Delete removes the
' selected row and saves at once. Change and delete are enabled only while the list has entries.
Imports Syvoza.slTools
Imports Syvoza.slBase.defs
Imports Syvoza.slTools.cTools

Public Class frmMailSel
    Inherits frmCombo

    Public dvMail As C1.Data.C1DataView
    Public DSMail As C1.Data.C1DataSet

    Private Sub frmMailSel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The same enabling rule runs again in cbList_ItemChanged, so it follows changes to the
        ' list.
        btChange.Enabled = cbList.ListCount <> 0
        btDelete.Enabled = cbList.ListCount <> 0
    End Sub

    Private Sub ViewMailAddr(ByVal pos As Integer)
        Using frm As New frmMailEdit
            If frm.ShowDialog(dvMail, pos) = Windows.Forms.DialogResult.OK Then
                Try
                    DSMail.Update()
                Catch ex As Exception
                    ' A save that breaks the IX_MailDest index is shown as a duplicate-name error;
                    ' any other failure shows the raw message.
                    If ExceptionContains(ex, "IX_MailDest") Then
                        SyvozaMessage.Show(My.Resources.TxtCeNomExisteDéjàDansLeCarnetDAdresse, My.Resources.TxtErreurDeSaisie)
                    Else
                        SyvozaMessage.Show(ex.Message, Me.Text)
                    End If
                End Try
            End If
        End Using
    End Sub

    Private Sub btAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAdd.Click
        ViewMailAddr(-1)
    End Sub

    Private Sub btChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChange.Click
        ViewMailAddr(cbList.SelectedIndex)
    End Sub

    Private Sub btDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelete.Click
        ' The combo's selected index is used directly as a position in dvMail, so both must list
        ' rows in the same order.
        dvMail(cbList.SelectedIndex).Delete()
        DSMail.Update()
    End Sub


    Private Sub cbList_ItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbList.ItemChanged
        btChange.Enabled = cbList.ListCount <> 0
        btDelete.Enabled = cbList.ListCount <> 0
    End Sub
End Class
