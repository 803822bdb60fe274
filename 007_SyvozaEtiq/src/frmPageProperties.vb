' Lists the page layouts held by a cEtiqPageManager and lets the user create, edit, delete and
' save them. ShowDialog stores the manager and binds the list, and every handler then works
' through that manager. Each change is followed by RefreshPageList so that the list matches the
' manager. Result returns the id of the selected layout.
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slEtiq


Public Class frmPageProperties
	Inherits Syvoza.slBase.frmBaseDlg

	''' <summary>
	''' Set only by ShowDialog, and every handler reads it, so the form must be opened through that
	''' overload.
	''' </summary>
	Private gEtiqPageMgr As cEtiqPageManager

	Public Overloads Function ShowDialog(_etiqPageMgr As cEtiqPageManager) As DialogResult
		gEtiqPageMgr = _etiqPageMgr
		' These are set before RefreshPageList assigns DataSource, so items show their Value and
		' SelectedValue yields their id.
		lstLayout.DisplayMember = "Value"
		lstLayout.ValueMember = "id"
		RefreshPageList()
		Return Me.ShowDialog
	End Function

	Private Sub RefreshPageList()
		lstLayout.DataSource = gEtiqPageMgr.GetEtiqPageList
	End Sub

	Private Sub OpenEtiqPageEditor(etiqPage As cEtiqPage)
		Dim frmEdit As New frmLayoutEditor
		' Only an OK result preserves the edited page in the manager and refreshes the list.
		If frmEdit.ShowDialog(etiqPage) = DialogResult.OK Then
			gEtiqPageMgr.PreserveEtiqPage(etiqPage)
			RefreshPageList()
		End If
		frmEdit.Dispose()
	End Sub

	Private Sub CreatePageLayout()

		Dim myEtiqPage As cEtiqPage = Nothing
		Using frm As New frmEnterName
			frm.MaxSize = 32
			' The Exit Do at the end means the name is asked for at most once. A duplicate name
			' shows the warning and returns without asking again.
			Do While frm.ShowDialog("Entrez le nom de la mise en page") = DialogResult.OK

				' A Nothing result marks a name that is already taken, as the warning below
				' reports.
				myEtiqPage = gEtiqPageMgr.CreateEtiqPage(frm.Result)
				If Not myEtiqPage Is Nothing Then
					OpenEtiqPageEditor(myEtiqPage)
				Else
					SyvozaMessage.Show("Ce nom de mise en page existe déjà", "Erreur", , MessageBoxIcon.Warning)
				End If
				Exit Do
			Loop
		End Using
	End Sub

	Private Sub DeletePageLayout(pageId As Int32)
		' A layout can be deleted only when no label uses it, and only after the user confirms.
		If gEtiqPageMgr.CountEtiqUsingFormat(pageId) = 0 Then
			If SyvozaMessage.Show("Voulez-vous réellement effacer cette mise en page ?", "Confirmation d'effacement", _
				SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
				gEtiqPageMgr.DeleteEtiqPage(pageId)
				RefreshPageList()

			End If
		Else
			SyvozaMessage.Show("Cette mise en page ne peut être effacée, des etiquettes l'utilisent.", "Attention", , MessageBoxIcon.Warning)
		End If
		
	End Sub

	Public ReadOnly Property Result As Int32
		Get
			Return CInt(lstLayout.SelectedValue)
		End Get
	End Property


	Private Sub lstLayout_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLayout.SelectedIndexChanged
		Dim myEtiqPage As cEtiqPage
		' Shows the selected layout in the preview. Default layouts get Edit and Delete disabled.
		myEtiqPage = gEtiqPageMgr.GetEtiqPage(CInt(lstLayout.SelectedValue))
		UcPageLayout1.LoadEtiq(myEtiqPage)
		If myEtiqPage.isDefault Then
			btEdit.Enabled = False
			btDelete.Enabled = False
		Else
			btEdit.Enabled = True
			btDelete.Enabled = True
		End If
	End Sub

	Private Sub btEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEdit.Click
		OpenEtiqPageEditor(gEtiqPageMgr.GetEtiqPage(CInt(lstLayout.SelectedValue)))
	End Sub


	Private Sub btNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNew.Click
		CreatePageLayout()
	End Sub

	Private Sub lstLayout_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLayout.DoubleClick
		OpenEtiqPageEditor(gEtiqPageMgr.GetEtiqPage(CInt(lstLayout.SelectedValue)))
	End Sub

	Private Sub btDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelete.Click
		DeletePageLayout(CInt(lstLayout.SelectedValue))
	End Sub

	Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
		' The index is kept because RefreshPageList rebinds the list, and it is restored
		' afterwards.
		Dim selectedIndex As Integer = lstLayout.SelectedIndex
		gEtiqPageMgr.Save()
		RefreshPageList()
		lstLayout.SelectedIndex = selectedIndex
	End Sub

	Private Sub frmPageProperties_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		' Yes saves and closes, No closes without saving, and Cancel sets e.Cancel so the form
		' stays open.
		If gEtiqPageMgr.HasChanges Then
			Select Case SyvozaMessage.Show("Voulez-vous sauvegarder les modifications en cours ?", "Sauvegarde", SyvozaMessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
				Case DialogResult.Yes
					gEtiqPageMgr.Save()
				Case DialogResult.No
					'nothing to do
				Case DialogResult.Cancel
					e.Cancel = True
			End Select

		End If
	End Sub

End Class
