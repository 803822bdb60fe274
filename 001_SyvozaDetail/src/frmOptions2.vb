' Shows a workstation options dialog that works in two modes, chosen by whether the current
' workstation already has an id. With an id, ShowDialog loads the per-workstation settings from
' defs.MyPoste into the controls and removes the workstation-assignment tab. Without one, only the
' assignment tab remains, and outside master mode the dialog refuses to open when no unassigned
' workstation is left. On OK, SaveOptions checks and records the workstation assignment through
' dvPoste and DSPoste, copies back the settings of the tabs that are still present, saves them
' through gDetailOptMgr, and ends the process when the assignment changed. Helper routines run
' sub-dialogs for colours, grid styles, mail options and date shortcuts.
Imports Syvoza.slBase
Imports Syvoza.slBons
Imports Syvoza.slCaisse
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slStock
Imports Syvoza.slStVt
Imports Syvoza.slTools

Public Class frmOptions2
	Inherits slBase.frmBaseDlg

#Region " Windows Form Designer generated code "


#End Region

	''' <summary>
	''' Set by SaveOptions when the workstation id changes; once true, SaveOptions disconnects and
	''' exits the process after saving.
	''' </summary>
	Private mustReboot As Boolean = False
	''' <summary>
	''' Both flags read their checkboxes directly, so a caller gets the state the user left once
	''' ShowDialog has returned.
	''' </summary>
	Public ReadOnly Property MustUpdateData() As Boolean
		Get
			Return Me.chkUpdateData.Checked
		End Get

	End Property
	Public ReadOnly Property MustUpdateImages() As Boolean
		Get
			Return Me.ChkUpdateImages.Checked
		End Get

	End Property



	''' <summary>
	''' Shadows the base ShowDialog so the controls are filled before display; it can return Cancel
	''' without showing the form when no workstation can be assigned.
	''' </summary>
	Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
		SetIcon(My.Resources.Options_16)
		' Sorted by description for display; SaveOptions re-sorts by id because DataView.Find
		' searches on the sort key.
		Me.dvPoste.Sort = "description"
		Me.DSPoste.Fill()
		Me.cbPoste.DisplayMember = "description"
		Me.cbPoste.ValueMember = "id"
		Me.cbPoste.DataSource = dvPoste

		' PosteId is tested as a Boolean: any nonzero id means the machine already has a
		' workstation, so the full option tabs are loaded, while zero leads to the assignment-only
		' branch.
		If Global.Syvoza.slBase.defs.MyPoste.PosteId Then
			' A blank entry with value 0 comes first so that no default criterion can be chosen;
			' the query excludes id 0 so it is not listed twice.
			cbCrit.Items.Add(New ListItem(" ", 0))
			SqlUtils.FillComboBox(cbCrit, "select id, nom from critere  WITH (nolock) where id <> 0 order by nom")
			Me.cbCrit.SelectedValue = Global.Syvoza.slBase.defs.MyPoste.DefaultCrit
            If slCommun.Utils.CanUsePR Then
                Me.chkSaisieDesPrixDeReventeLorsDeLaCreationDunArticle.Checked = Global.Syvoza.slBase.defs.MyPoste.EnterPReventeOnNewArt
                cbDepot.DisplayMember = "raison_sociale"
                cbDepot.ValueMember = "id"
                cbDepot.DataSource = gMagSelector.ElemList()
                ' gIdDepot is tested as a Boolean: with 0 the first depot in the list is selected,
                ' and with 7 the depot whose id is 7 is selected.
                If gIdDepot Then
                    Me.cbDepot.SelectedValue = gIdDepot
                Else
                    Me.cbDepot.SelectedIndex = 0
                End If
            Else
                ' SaveOptions checks gbRevente.Visible, so hiding the group also keeps the resale
                ' fields from being saved.
                Me.gbRevente.Visible = False
            End If

			Me.chkShowEAN.Checked = Global.Syvoza.slBase.defs.MyPoste.ShowEAN
			Me.chkAssistSaisieMod.Checked = Global.Syvoza.slBase.defs.MyPoste.AssistanceSaisieModeles

			Me.cbPoste.SelectedValue = Global.Syvoza.slBase.defs.MyPoste.PosteId
			' The assignment tab is removed, but cbPoste keeps the current id, so SaveOptions
			' leaves the assignment unchanged.
			Me.dtOptions.TabPages.Remove(tpPoste)
			Me.lblBackColor.BackColor = Color.FromArgb(Global.Syvoza.slBase.defs.MyPoste.MainWindowBackColor)

			Me.tbImageDir.Text = Global.Syvoza.slBase.defs.MyPoste.ImageDirectory
            ' An empty per-workstation inventory format falls back to the global one.
            If Global.Syvoza.slBase.defs.MyPoste.FormatInventaire = "" Then
                Me.UcFormatInventaire1.Initialize(gGlobalOptions.FormatInventaire)
            Else
                Me.UcFormatInventaire1.Initialize(Global.Syvoza.slBase.defs.MyPoste.FormatInventaire)
            End If

			' With images on Azure, the image folder and the sync tab are both hidden. Otherwise a
			' distant workstation keeps sync but hides the local folder, and a local one keeps the
			' folder but loses sync. SaveOptions branches on which tabs remain.
			If gGlobalOptions.ImagesOnAzure Then
				Me.gbImages.Visible = False
				Me.dtOptions.TabPages.Remove(Me.tpSync)
			Else
				If Global.Syvoza.slBase.defs.MyPoste.IsDistant = True Then
					Me.gbImages.Visible = False
				Else
					Me.dtOptions.TabPages.Remove(Me.tpSync)
				End If
			End If

			Me.dtOptions.SelectedTab = Me.tpApps

			Me.chkPrintPreview.Checked = Global.Syvoza.slBase.defs.MyPoste.DispPrintPrev
			Me.chkUsePreformatedPaper.Checked = Global.Syvoza.slBase.defs.MyPoste.UsePreformatedPaper
			Me.chkHidePrintFourn.Checked = Global.Syvoza.slBase.defs.MyPoste.HideFournOnPrint
			Me.chkPrintEtiqMyPoste.Checked = Global.Syvoza.slBase.defs.MyPoste.EtiqPrintOnlyMyPoste

			Me.tbMentionTaxeFacture.Text = Global.Syvoza.slBase.defs.MyPoste.MentionTaxeFacture

			' A true LoadSimpleProductFilter maps to the do-not-load option, and SaveOptions
			' writes it back from the same radio button.
			If Global.Syvoza.slBase.defs.MyPoste.LoadSimpleProductFilter Then
				Me.rbFilterDoNotLoad.Checked = True
			Else
				Me.rbFilterLoadAll.Checked = True
			End If

		Else
			' Outside master mode only unassigned workstations may be taken; the filter here only
			' counts them and is cleared right after, so the combo still lists every workstation.
			If gMasterMode = False Then
				Me.dvPoste.RowFilter = "assigned=0"
				If Me.dvPoste.Count = 0 Then
					SyvozaMessage.Show(My.Resources.TxtAucunNouveauPosteDeTravailNePeutEtreAssigne, _
					My.Resources.TxtUtilisezLApplicationDAdministrationSurLeServeurAfin, _
					My.Resources.TitleAssignementDePoste, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
					Return System.Windows.Forms.DialogResult.Cancel
				End If
			End If
			Me.dvPoste.RowFilter = ""

			' With these tabs removed, SaveOptions skips the application and extended settings
			' blocks.
			Me.dtOptions.TabPages.Remove(Me.tpApps)
			Me.dtOptions.TabPages.Remove(Me.tpSync)
			Me.dtOptions.TabPages.Remove(Me.tpExtended)

			Me.ActiveControl = Me.cbPoste
			Me.StartPosition = FormStartPosition.CenterScreen

		End If

		slStVt.Utils.DisplayStyle = Nothing
		Return MyBase.ShowDialog
	End Function

	Private Sub frmOptions_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		FillShortcutList()
	End Sub

	''' <summary>
	''' Runs from the OK button; each rejection path sets DialogResult to None so the dialog stays
	''' open on that click.
	''' </summary>
	Private Sub SaveOptions()
		Dim i As Integer = CInt(cbPoste.SelectedValue)
		' Find needs the view sorted on the searched column, and re-sorting can move the combo's
		' selection, so the chosen id is set back.
		Me.dvPoste.Sort = "id"
		cbPoste.SelectedValue = i
		' A workstation already marked as assigned to another id can be taken over only in master
		' mode, after the user confirms; otherwise the choice is refused.
		If CType(dvPoste(dvPoste.Find(i))("assigned"), Boolean) Then
			If i <> defs.gDetailOptMgr.PosteId Then
				If gMasterMode Then
					If Syvoza.slTools.SyvozaMessage.Show( _
							My.Resources.TxtCePosteDeTravailEstDejaAssigneAUneAutreMachine, _
								My.Resources.TxtConfirmezLAttribution, _
									My.Resources.TitleAttention, _
										SyvozaMessageBoxButtons.YesNo, _
											MessageBoxIcon.Question) _
												= System.Windows.Forms.DialogResult.No Then
						Me.DialogResult = System.Windows.Forms.DialogResult.None
						Exit Sub
					End If
				Else
					slTools.SyvozaMessage.Show(My.Resources.TxtCePosteDeTravailEstDejaAssigneAUneAutreMachine, My.Resources.TxtSelectionnezUnAutrePoste, My.Resources.TitleErreurDeSelection, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
					Me.DialogResult = System.Windows.Forms.DialogResult.None
					Exit Sub
				End If
			Else
				'OK
			End If
		End If
		' When the id changes, the previous row is released (ignored if it is gone), the new row
		' is marked as assigned, pending edits are committed and DSPoste.Update pushes them. For
		' example, moving from 3 to 5 sets row 3 to False and row 5 to True.
		If defs.gDetailOptMgr.PosteId <> i Then
			If defs.gDetailOptMgr.PosteId Then
				Try
					dvPoste(dvPoste.Find(defs.gDetailOptMgr.PosteId))("assigned") = False
				Catch ex As Exception
					'The Row might not exist anymore
				End Try
			End If
			defs.gDetailOptMgr.PosteId = i
			dvPoste(dvPoste.Find(i))("assigned") = True
			Me.BindingContext(Me.dvPoste).EndCurrentEdit()
			Me.DSPoste.Update()
			mustReboot = True
		End If

		' Tab presence shows whether ShowDialog loaded these controls, so controls that were never
		' filled do not overwrite stored values.
		If Me.dtOptions.TabPages.Contains(tpApps) Then
			' When the image folder is local, an empty or missing folder blocks the save, and the dialog stays open.
			If Not gGlobalOptions.ImagesOnAzure AndAlso slBase.defs.MyPoste.IsDistant = False AndAlso IO.Directory.Exists(tbImageDir.Text) = False Then
				SyvozaMessage.Show(String.Format(My.Resources.TxtFormatLeRepertoireDeStockageDesImages0EstIntrouvableVeuillez, tbImageDir.Text), _
				My.Resources.TitleErreurDAcces, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Warning)
				Me.DialogResult = System.Windows.Forms.DialogResult.None
				Exit Sub
			End If
			Global.Syvoza.slBase.defs.MyPoste.DispPrintPrev = Me.chkPrintPreview.Checked
			Global.Syvoza.slBase.defs.MyPoste.UsePreformatedPaper = Me.chkUsePreformatedPaper.Checked
			Global.Syvoza.slBase.defs.MyPoste.HideFournOnPrint = Me.chkHidePrintFourn.Checked
			Global.Syvoza.slBase.defs.MyPoste.EtiqPrintOnlyMyPoste = Me.chkPrintEtiqMyPoste.Checked

			Global.Syvoza.slBase.defs.MyPoste.ImageDirectory = tbImageDir.Text
			Global.Syvoza.slBase.defs.MyPoste.MainWindowBackColor = lblBackColor.BackColor.ToArgb
			gDateShortcutMgr.SaveShortcuts()

		End If
		If Me.dtOptions.TabPages.Contains(tpExtended) Then
			Global.Syvoza.slBase.defs.MyPoste.FormatInventaire = Me.UcFormatInventaire1.Data
			Global.Syvoza.slBase.defs.MyPoste.DefaultCrit = CInt(Me.cbCrit.SelectedValue)
			Global.Syvoza.slBase.defs.MyPoste.LoadSimpleProductFilter = Me.rbFilterDoNotLoad.Checked
			Global.Syvoza.slBase.defs.MyPoste.ShowEAN = Me.chkShowEAN.Checked
			Global.Syvoza.slBase.defs.MyPoste.AssistanceSaisieModeles = Me.chkAssistSaisieMod.Checked
			If Me.gbRevente.Visible Then
				Global.Syvoza.slBase.defs.MyPoste.EnterPReventeOnNewArt = Me.chkSaisieDesPrixDeReventeLorsDeLaCreationDunArticle.Checked
				Global.Syvoza.slBase.defs.MyPoste.IdDepot = CInt(Me.cbDepot.SelectedValue)
				' Also stored in gIdDepot, which the next ShowDialog uses to preselect the depot.
				gIdDepot = CInt(Me.cbDepot.SelectedValue)
			End If
		End If

		' Sits outside the tab checks, so it is written in both modes.
		Global.Syvoza.slBase.defs.MyPoste.MentionTaxeFacture = Me.tbMentionTaxeFacture.Text

		' Saves all MyPoste changes before any exit caused by a changed assignment.
		defs.gDetailOptMgr.SaveOptions()
		If mustReboot Then
			' A changed workstation needs a restart: the connection is closed, the user is told,
			' and the process exits with code 1.
			gTxMgr.Disconnect()
			SyvozaMessage.Show(My.Resources.TxtRedemarrezLApplicationPourQueLesModificationsSoient, My.Resources.TitleAttention)
			System.Environment.Exit(1)
			Me.DialogResult = System.Windows.Forms.DialogResult.Abort
			End If
	End Sub

	''' <summary>
	''' Starts from the stored colour rather than the label's, so the preview holds the pick and
	''' MyPoste gets it only on save.
	''' </summary>
	Private Sub ChangeBackColor()
		Me.ColorDialog1.Color = Color.FromArgb(Global.Syvoza.slBase.defs.MyPoste.MainWindowBackColor)
		If Me.ColorDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
			lblBackColor.BackColor = Me.ColorDialog1.Color
		End If
	End Sub

	Private Sub SelectImageDirectory()
		' Length is tested as a Boolean: a non-empty path that exists seeds the browser, and
		' anything else opens it with no path.
		If tbImageDir.Text.Length AndAlso IO.Directory.Exists(tbImageDir.Text) Then
			fbImage.SelectedPath = tbImageDir.Text
		Else
			fbImage.SelectedPath = ""
		End If
		fbImage.ShowNewFolderButton = True
		fbImage.Description = My.Resources.TxtSelectionnerLeRepertoireContenantLesImagesDesModeles
		If Me.fbImage.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
			tbImageDir.Text = fbImage.SelectedPath
		End If
	End Sub

	''' <summary>
	''' Mode 0 comes from the grid button and 1 from the print button.
	''' </summary>
	Private Sub ConfigGrids(ByVal mode As Integer)
		Using frmStyles As New frmStyles
			frmStyles.ShowDialog(mode)
		End Using
	End Sub

	''' <summary>
	''' Each character of ShortcutStringList is one shortcut key; the list is sorted and its first
	''' item selected, which raises SelectedIndexChanged and refreshes the description.
	''' </summary>
	Private Sub FillShortcutList()
		Dim s As String = gDateShortcutMgr.ShortcutStringList
		Me.cbShortcuts.Items.Clear()
		For Each c As Char In s
			Me.cbShortcuts.Items.Add(c)
		Next
		Me.cbShortcuts.Sorted = True
		Me.cbShortcuts.SelectedIndex = 0
	End Sub

	Private Sub AddShortcut()
		Using frmAddShortcut As New frmAddShortcut
			If frmAddShortcut.ShowDialog = System.Windows.Forms.DialogResult.OK Then
				FillShortcutList()
			End If
		End Using
	End Sub

	Private Sub DeleteShortcut()
		If slTools.SyvozaMessage.Show(String.Format(My.Resources.TxtFormatConfirmezVousLEffacementDuRaccourcis0, Me.cbShortcuts.Text), My.Resources.TitleEffacementDeRaccourcis, slTools.SyvozaMessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
			' Shortcuts are keyed by a single character, so the first character of the text is the
			' key.
			gDateShortcutMgr.DeleteShortcut(Me.cbShortcuts.Text(0))
			FillShortcutList()
		End If
	End Sub

	Private Sub SelectShortcut()
		' Default shortcuts are shown in brown and cannot be deleted.
		If gDateShortcutMgr.IsDefault(Me.cbShortcuts.Text(0)) Then
			Me.lblDesc.ForeColor = Color.Brown
			Me.btDelShortcut.Enabled = False
		Else
			Me.lblDesc.ForeColor = Color.Black
			Me.btDelShortcut.Enabled = True
		End If
		Me.lblDesc.Text = gDateShortcutMgr.GetShortcutFullDesc(Me.cbShortcuts.Text(0))
	End Sub

	Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
		SaveOptions()
	End Sub

	Private Sub btGridColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btGridColor.Click
		Me.ConfigGrids(0)
	End Sub

	Private Sub btPrintColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrintColor.Click
		Me.ConfigGrids(1)
	End Sub

	Private Sub btAddShortcut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddShortcut.Click
		AddShortcut()
	End Sub

	Private Sub btDelShortcut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelShortcut.Click
		DeleteShortcut()
	End Sub

	Private Sub cbShortcuts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbShortcuts.SelectedIndexChanged
		SelectShortcut()
	End Sub

	Private Sub btBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btBrowse.Click
		SelectImageDirectory()
	End Sub

	Private Sub DSPoste_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSPoste.BeforeFill
		' Runs before every Fill and keeps only workstation rows whose idMag is NULL.
		e.Filter.Add(New C1.Data.FilterCondition(Me.DSPoste, Me.dvPoste.TableViewName, "idMag is NULL"))
	End Sub

	''' <summary>
	''' Picks the help page by matching the selected tab's TabIndex; a tab that matches none opens
	''' no help.
	''' </summary>
	Protected Overrides Sub DisplayHelp()
		Dim i As Integer = dtOptions.SelectedTab.TabIndex

		If i = tpApps.TabIndex Then
			LaunchHelp(slBase.HelpPage.Raccourcis)
		ElseIf i = tpExtended.TabIndex Then
			LaunchHelp(slBase.HelpPage.OptionsClients)
		ElseIf i = tpSync.TabIndex Then
			LaunchHelp(slBase.HelpPage.Synchronisation)
		ElseIf i = tpPoste.TabIndex Then
			LaunchHelp(slBase.HelpPage.AssignementDePoste)
		End If
	End Sub

	Private Sub btBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btBackColor.Click
		ChangeBackColor()
	End Sub

	Private Sub btMailOpt_Click(sender As Object, e As EventArgs) Handles btMailOpt.Click
		Using frmMailOptions As New frmMailOptions
			frmMailOptions.ShowDialog()
		End Using
	End Sub
End Class
