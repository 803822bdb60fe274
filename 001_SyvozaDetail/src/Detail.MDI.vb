' Serves as the ribbon-driven main window. Most handlers open one modal dialog inside a Using
' block, often passing a TypeBon, TypeFact or TypeBonLivraison value that selects which kind of
' document the shared form works on. A style toggle writes the chosen style into the form, the
' poste and globals, then reapplies it, and the ribbon's VisualStyleChanged event syncs the toggle
' check marks. CheckBackup starts a BackgroundWorker whose DoWork encodes its finding in e.Result
' (a Date, False or Nothing) for RunWorkerCompleted to turn into a warning on the UI thread. Some
' handlers refresh shared state after their dialog closes, through CheckFournCat, CheckClient, the
' global selectors or SyncData.
Imports C1.Win.C1Ribbon
Imports Syvoza.slBase
Imports Syvoza.slBase.defs
Imports Syvoza.slConnect
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools.defs
Imports Syvoza.slCommun.defs

Partial Public Class frmDetail
	Inherits Syvoza.slCommun.frmMain

	''' <summary>
	''' The three style toggles share this handler and tell themselves apart by the ID string, so
	''' these literals must match the designer IDs. An ID matching none of them leaves VisualStyle
	''' unchanged, yet the current style is still pushed to the globals and reapplied.
	''' </summary>
	Private Sub StyleButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Office2007BlueStyleButton.Click, Office2007SilverStyleButton.Click, Office2007BlackStyleButton.Click

		' CType throws InvalidCastException if sender is not a RibbonToggleButton; only the three
		' toggles are wired here.
		Dim button As RibbonToggleButton = CType(sender, RibbonToggleButton)
		If button.ID = "Office2007BlueStyleButton" Then
			Me.VisualStyle = VisualStyle.Office2007Blue
		ElseIf button.ID = "Office2007SilverStyleButton" Then
			Me.VisualStyle = VisualStyle.Office2007Silver
		ElseIf button.ID = "Office2007BlackStyleButton" Then
			Me.VisualStyle = VisualStyle.Office2007Black
		End If

		' The style is copied into the poste and into gVisualStyle, so code reading those values
		' instead of this form's property sees the new choice.
		MyPoste.GlobalVisualStyle = Me.VisualStyle
		gVisualStyle = Me.VisualStyle
		' The dialog back color is read again after each style change rather than kept from
		' startup.
		gDialogsBackColor = Syvoza.slBase.Utils.GetBackColor
		SetVisualStyle()


	End Sub
	''' <summary>
	''' Reacts to any change of the ribbon style, not only those made by StyleButton_Click, so the
	''' toggle states follow the style whichever way it was set.
	''' </summary>
	Private Sub c1Ribbon1_VisualStyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1Ribbon1.VisualStyleChanged
		UpdateRibbonStyleMenuCheckMark()
	End Sub
	''' <summary>
	''' Presses only the toggle matching the current style; for any other style the Case Else branch
	''' leaves every toggle as it was.
	''' </summary>
	Private Sub UpdateRibbonStyleMenuCheckMark()
		Select Case Me.VisualStyle
			Case VisualStyle.Office2007Blue
				Office2007BlueStyleButton.Pressed = True
			Case VisualStyle.Office2007Silver
				Office2007SilverStyleButton.Pressed = True
			Case VisualStyle.Office2007Black
				Office2007BlackStyleButton.Pressed = True
			Case Else
		End Select

	End Sub

	''' <summary>
	''' RunWorkerAsync throws InvalidOperationException while the worker is still busy, so this must
	''' not be called again before RunWorkerCompleted has run.
	''' </summary>
	Private Sub CheckBackup()
		backupBackgroundWorker.RunWorkerAsync()
	End Sub

	''' <summary>
	''' Runs on a worker thread and reports through e.Result: a Date means the last full backup is
	''' over a day old, False means the newest backup was written to a path starting with "c", and
	''' Nothing means no warning. Any exception, for example from the connection or the query, ends
	''' up in e.Error instead.
	''' </summary>
	Private Sub backupBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles backupBackgroundWorker.DoWork
		Dim sqlInspector As New slSQL.cSQLServerMgr()
		' Connects with the configured server, user and database; the password is built from the
		' user name through BuildPassword rather than read from the configuration.
		sqlInspector.SetServer(gDBConfigMgr.server, gDBConfigMgr.UserName, TransactionMgr.BuildPassword(gDBConfigMgr.UserName, False), gDBConfigMgr.database)
		Dim lastBackupDate As Date = sqlInspector.LastDataBackupDate(gDBConfigMgr.database)
		' For a Date, Nothing is the default value, so a default date returned by
		' LastDataBackupDate skips both checks and falls through to the no-warning result.
		If lastBackupDate <> Nothing Then
			' Example: with the last backup at 22:00 one evening, AddDays(1) gives 22:00 the next
			' evening, so a run at 09:00 two mornings later reports that earlier date. This check
			' returns before the drive check, so a stale backup on C: is reported only as stale.
			If lastBackupDate.AddDays(1) < Now Then
				'the last backup is more than one day old
				e.Result = lastBackupDate
				Exit Sub
			End If
			' Fetches the device name of the newest full ('D') backup that is not copy-only for
			' this database; single quotes in the name are doubled to keep the SQL literal intact.
			' Only the first character is tested after ToLower, so any device name beginning with
			' "c" or "C" triggers the local-disk warning.
			If slCommun.SqlUtils.GetStringFromBase("SELECT physical_device_name FROM msdb.dbo.backupmediafamily F inner join msdb.dbo.backupset backupset_outer on F.media_set_id = backupset_outer.media_set_id " & _
												"WHERE backupset_outer.database_name = '" & Replace(gDBConfigMgr.database, "'", "''") & "' " & _
												"AND backupset_outer.type = 'D' AND backupset_outer.backup_start_date = " & _
												"(SELECT MAX(backupset_inner.backup_start_date)" & _
												"                                            FROM msdb.dbo.backupset backupset_inner" & _
												"                                            WHERE(backupset_inner.database_name = backupset_outer.database_name)" & _
												"                                                 AND backupset_inner.type = backupset_outer.type" & _
												"                                                 AND backupset_inner.is_copy_only = 0 ) AND backupset_outer.is_copy_only = 0").ToLower.StartsWith("c") Then
				'the last backup was written to the local C: drive
				e.Result = False
				Exit Sub
			End If
		Else
			'server not configured , no check
		End If
		' Also reached when the backup is recent and its device name does not start with "c".
		e.Result = Nothing
	End Sub
	''' <summary>
	''' Runs back on the UI thread once DoWork has finished or thrown.
	''' </summary>
	Private Sub backupBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles backupBackgroundWorker.RunWorkerCompleted

		' A failed check is treated like a passed one: the user sees nothing in either case.
		If e.Error IsNot Nothing OrElse e.Result Is Nothing Then
			'no backup problem, or the check could not run : no warning
		Else
			' No warning is shown on the development machine, whatever the result.
			If Not slTools.cTools.IsDevSyvozaMachine Then
				' The splash screen is hidden before the message box is shown.
				HideSplashScreen()
				' A boxed Boolean False always converts to the text "False", while a Date result
				' converts to date text, so the string test separates the two result kinds.
				If e.Result.ToString = "False" Then
					slTools.SyvozaMessage.Show(My.Resources.TxtAttentionLaSauvegardeDeLaBaseSEffectueSurLeDisqueLocal,
											   My.Resources.TxtContactezVotreAdministrateurPourModifierLesOptionsDe, My.Resources.TitleSauvegardeDeLaBase)
				Else
					' The Date result fills placeholder {0} of the resource format string.
					slTools.SyvozaMessage.Show(String.Format(My.Resources.TxtAttentionIlNYAPasEuDeSauvegardeDeLaBaseDepuisLe0DdMM, e.Result),
											   My.Resources.ContactezVotreAdministrateurPourVerifierLeStatusDeDalroNex, My.Resources.TitleSauvegardeDeLaBase)
				End If
			End If
		End If

	End Sub
	''' <summary>
	''' Returns the top panel under the mouse, or None when the pointer is over neither panel or the
	''' panel found is busy. TopLeft is tested first, so where both bounds contain the point TopLeft
	''' wins.
	''' </summary>
	Private Function ValidateControl() As PanelPosition
		' MousePosition is in screen coordinates; it is converted to TableLayoutPanel1 client
		' coordinates before being compared with the panels' Bounds.
		Dim mousePos As Point = Me.TableLayoutPanel1.PointToClient(MousePosition)
		Dim position As PanelPosition

		If pnlTopLeft.Bounds.Contains(mousePos) Then
			position = PanelPosition.TopLeft
		ElseIf Me.pnlTopRight.Bounds.Contains(mousePos) Then
			position = PanelPosition.TopRight
		Else
			Return PanelPosition.None
		End If

		' panelList is indexed by the PanelPosition found; a busy panel is reported as None so
		' callers treat it as no valid target.
		If Me.panelList(position).IsBusy Then
			Return PanelPosition.None
		Else
			Return position
		End If
	End Function

	''' <summary>
	''' CheckFournCat runs after the category list closes, whatever the dialog result.
	''' </summary>
	Private Sub cmd_FicheCat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_FicheCat.Click
		Using frm As New Syvoza.Detail.dtCateg.frmCatList
			frm.ShowDialog()
			CheckFournCat()
		End Using
	End Sub

	Private Sub cmd_FicheGammes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_FicheGammes.Click
		Using frm As New Syvoza.Detail.dtCateg.frmGamList
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_FicheGrilles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_FicheGrilles.Click
		Using frm As New Syvoza.Detail.dtCateg.frmGriList
			frm.ShowDialog()
		End Using
	End Sub

	''' <summary>
	''' CheckFournCat is re-run only when the dialog returns OK and the stock tab is still disabled;
	''' once that tab is enabled the check is skipped.
	''' </summary>
	Private Sub cmd_FicheFourn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_FicheFourn.Click
		Using frm As New Syvoza.Detail.dtCateg.FrmFourn
			If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso Not Me.rbTabStocks.Enabled Then CheckFournCat()
		End Using
	End Sub

	Private Sub cmd_FicheClient_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_FicheClient.Click
		' On OK, the client check runs only while the GC tab is disabled, and both global client
		' selectors are disposed and rebuilt so later lookups use new instances created after the
		' edit. Code holding the old references would hold disposed objects.
		Using frm As New Syvoza.Detail.dtCateg.FrmClient
			If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
				If Not Me.rbTabGC.Enabled Then CheckClient()
				gClientSelector.Dispose()
				gCliMagSelector.Dispose()
				gClientSelector = New Syvoza.slCommun.cClientSel
				gCliMagSelector = New Syvoza.slCommun.cCliMagSel
			End If
		End Using
	End Sub

	''' <summary>
	''' On a distant poste, data is synchronised after the models dialog closes, whatever its
	''' result.
	''' </summary>
	Private Sub cmd_FicheModel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_FicheModel.Click
		Using frm As New Syvoza.slBons.frmModeles
			frm.ShowDialog()
			If MyPoste.IsDistant Then Me.SyncData()
		End Using
	End Sub

	Private Sub cmd_FicheArtSpec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_FicheArtSpec.Click
		Using frm As New Syvoza.slCaisse.frmRechArtSpec
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_FicheColis_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_FicheColis.Click
		Using frm As New Syvoza.slBons.frmRechColis
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_FicheCrit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_FicheCrit.Click
		Using frm As New Syvoza.Detail.dtCateg.frmCrit
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_FicheTransport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_FicheTransport.Click
		Using frm As New Syvoza.Detail.dtCateg.frmTransporteurs
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_ConsBC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ConsBC.Click
		Using frm As New Syvoza.slBons.frmRechBC
			frm.ShowDialog()
		End Using
	End Sub

	''' <summary>
	''' frmCommande and frmSaisieCB are opened in matching pairs of handlers with the same TypeBon
	''' value; the value passed to ShowDialog decides which document kind the shared form enters.
	''' </summary>
	Private Sub cmd_SaisieCommandeModele_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieCommandeModele.Click
		Using frm As New Syvoza.slBons.frmCommande
			frm.ShowDialog(TypeBon.bcFournisseur)
		End Using
	End Sub

	Private Sub cmd_SaisieCommandeCB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieCommandeCB.Click
		Using frm As New Syvoza.slBons.frmSaisieCB
			frm.ShowDialog(TypeBon.bcFournisseur)
		End Using
	End Sub

	Private Sub cmd_ConsBLBR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ConsBL.Click
		Using frm As New Syvoza.slBons.frmRechBL
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_SaisieLivrManuel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieLivrManuel.Click
		Using frm As New Syvoza.slBons.frmCommande
			frm.ShowDialog(TypeBon.blFournisseurFromLivraison)
		End Using
	End Sub

	Private Sub cmd_SaisieLivrCB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieLivrCB.Click
		Using frm As New Syvoza.slBons.frmSaisieCB
			frm.ShowDialog(TypeBon.blFournisseurFromLivraison)
		End Using
	End Sub

	''' <summary>
	''' SetModeSaisie must come before ShowDialog, which blocks until the dialog closes, so the
	''' search form opens in entry mode; cmd_ConsBC opens the same form without it for consultation.
	''' </summary>
	Private Sub cmd_SaisieLivrBC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieLivrBC.Click
		Using frm As New Syvoza.slBons.frmRechBC
			frm.SetModeSaisie()
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_SaisieRetourManuel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieRetourManuel.Click
		Using frm As New Syvoza.slBons.frmCommande
			frm.ShowDialog(TypeBon.rtFournisseur)
		End Using
	End Sub

	Private Sub cmd_SaisieRetourCB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieRetourCB.Click
		Using frm As New Syvoza.slBons.frmSaisieCB
			frm.ShowDialog(TypeBon.rtFournisseur)
		End Using
	End Sub

	Private Sub cmd_ConsFactAvoir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ConsFact.Click
		Using frm As New Syvoza.Detail.dtBons2.frmRechFA
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub mniFactSBL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieFactSBL.Click
		Using frm As New Syvoza.Detail.dtBons2.frmSaisieFact
			frm.ShowDialog(TypeBon.facFournisseurSANSBL)
		End Using
	End Sub

	''' <summary>
	''' The same FrmRechBlFact form serves invoices (BLsortant here) and credit notes (BRentrant in
	''' mniAvoir_Click).
	''' </summary>
	Private Sub mniFactBL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieFactBL.Click
		Using frm As New Syvoza.Detail.dtBons2.FrmRechBlFact
			frm.ShowDialog(TypeBonLivraison.BLsortant)
		End Using
	End Sub

	Private Sub mniAvoir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieAvoir.Click
		Using frm As New Syvoza.Detail.dtBons2.FrmRechBlFact
			frm.ShowDialog(TypeBonLivraison.BRentrant)
		End Using
	End Sub

	''' <summary>
	''' Clicking the menu itself opens its drop-down, so its items are reached from a single click.
	''' </summary>
	Private Sub mnu_SaisieBonAtyp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_SaisieBonAtyp.Click
		mnu_SaisieBonAtyp.DroppedDown = True
	End Sub

	''' <summary>
	''' One frmAtypique form handles four document kinds, chosen by the TypeBon value in this
	''' handler and the next three.
	''' </summary>
	Private Sub mniAtyLivr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieAtypLivr.Click
		Using frm As New Syvoza.Detail.dtBons2.frmAtypique
			frm.ShowDialog(TypeBon.blFournisseurFromLivraison)
		End Using
	End Sub

	Private Sub mniAtyRetour_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieAtypRetour.Click
		Using frm As New Syvoza.Detail.dtBons2.frmAtypique
			frm.ShowDialog(TypeBon.rtFournisseur)
		End Using
	End Sub

	Private Sub mniAtyFact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieAtypFact.Click
		Using frm As New Syvoza.Detail.dtBons2.frmAtypique
			frm.ShowDialog(TypeBon.facFournisseurSANSBL)
		End Using
	End Sub

	Private Sub mniAtyAvoir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieAtypAvoir.Click
		Using frm As New Syvoza.Detail.dtBons2.frmAtypique
			frm.ShowDialog(TypeBon.avfFournisseur)
		End Using
	End Sub

	Private Sub cmd_Echeancier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ConsEcheancier.Click
		Using frm As New Syvoza.Detail.dtBons2.frmEchFourn
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_SaisieCommandeRetroManuel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieCommandeRetroManuel.Click
		Using frm As New Syvoza.slBons.frmCommande
			frm.ShowDialog(TypeBon.rtFournisseurFromBcI)
		End Using
	End Sub

	Private Sub cmd_SaisieCommandeRetroCB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieCommandeRetroCB.Click
		Using frm As New Syvoza.slBons.frmSaisieCB
			frm.ShowDialog(TypeBon.rtFournisseurFromBcI)
		End Using
	End Sub

	Private Sub cmd_ConsBCInterne_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ConsBCInterne.Click
		Using frm As New Syvoza.slBons.frmRechBCInterne
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_ConsBCInterneGroupe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ConsBCInterneGroupe.Click
		Using frm As New Syvoza.slBons.frmRechBCIG
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_SaisieRetroManuel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieRetroManuel.Click
		Using frm As New Syvoza.slBons.frmCommande
			frm.ShowDialog(TypeBon.rtInterne)
		End Using
	End Sub

	Private Sub cmd_SaisieRetroCB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieRetroCB.Click
		Using frm As New Syvoza.slBons.frmSaisieCB
			frm.ShowDialog(TypeBon.rtInterne)
		End Using
	End Sub

	''' <summary>
	''' Same pattern as cmd_SaisieLivrBC: entry mode is set before the modal search is shown.
	''' </summary>
	Private Sub cmd_SaisieRetroBCI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieRetroBCI.Click
		Using frm As New Syvoza.slBons.frmRechBCInterne
			frm.SetModeSaisie()
			frm.ShowDialog()
		End Using
	End Sub

	''' <summary>
	''' frmRechBLInterne is put into entry mode for BLInterne here, while cmd_ConsBLInterne opens it
	''' without SetModeSaisie for consultation.
	''' </summary>
	Private Sub cmd_SaisieLivrRetro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieLivrRetro.Click
		Using frm As New Syvoza.slBons.frmRechBLInterne
			frm.SetModeSaisie(TypeBonLivraison.BLInterne)
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_SaisieCreaStockManuel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieCreaStockManuel.Click
		Using frm As New Syvoza.slBons.frmCommande
			frm.ShowDialog(TypeBon.creation)
		End Using
	End Sub

	Private Sub cmd_SaisieCreaStockCB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieCreaStockCB.Click
		Using frm As New Syvoza.slBons.frmSaisieCB
			frm.ShowDialog(TypeBon.creation)
		End Using
	End Sub

	Private Sub cmd_SaisieSortieStockManuel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieSortieStockManuel.Click
		Using frm As New Syvoza.slBons.frmCommande
			frm.ShowDialog(TypeBon.sortie)
		End Using
	End Sub

	Private Sub cmd_SaisieSortieStockCB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieSortieStockCB.Click
		Using frm As New Syvoza.slBons.frmSaisieCB
			frm.ShowDialog(TypeBon.sortie)
		End Using
	End Sub

	Private Sub cmd_ConsBLInterne_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ConsBLInterne.Click
		Using frm As New Syvoza.slBons.frmRechBLInterne
			frm.ShowDialog()
		End Using
	End Sub

	''' <summary>
	''' The BLI search form and the automatic form each take TypeFact.facInterne for internal
	''' invoices or TypeFact.avInterne for internal credit notes.
	''' </summary>
	Private Sub cmd_SaisieFactureInterne_BLI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieFactureInterne_BLI.Click
		Using frm As New Syvoza.Detail.dtBons2.frmRechBLFactInterne
			frm.ShowDialog(TypeFact.facInterne)
		End Using
	End Sub

	Private Sub cmd_SaisieFactureInterne_Auto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieFactureInterne_Auto.Click
		Using frm As New Syvoza.Detail.dtBons2.frmAutoFactInterne
			frm.ShowDialog(TypeFact.facInterne)
		End Using
	End Sub

	Private Sub cmd_SaisieAvoirInterne_BLI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieAvoirInterne_BLI.Click
		Using frm As New Syvoza.Detail.dtBons2.frmRechBLFactInterne
			frm.ShowDialog(TypeFact.avInterne)
		End Using
	End Sub

	Private Sub cmd_SaisieAvoirInterne_Auto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaisieAvoirInterne_Auto.Click
		Using frm As New Syvoza.Detail.dtBons2.frmAutoFactInterne
			frm.ShowDialog(TypeFact.avInterne)
		End Using
	End Sub

	Private Sub cmd_ConsFactInterne_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ConsFactInterne.Click
		Using frm As New Syvoza.Detail.dtBons2.frmRechFAInterne
			frm.ShowDialog()
		End Using
	End Sub

	''' <summary>
	''' frmSaisieBonClient and frmSaisieBonClientCB are paired like the supplier forms, each opened
	''' with bcClient, blClient or rtClient.
	''' </summary>
	Private Sub cmd_ClientCommande_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientCommandeMod.Click
		Using frm As New Syvoza.Detail.dtBons2.frmSaisieBonClient
			frm.ShowDialog(TypeBon.bcClient)
		End Using
	End Sub

	Private Sub cmd_ClientCommandeCB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientCommandeCB.Click
		Using frm As New Syvoza.Detail.dtBons2.frmSaisieBonClientCB
			frm.ShowDialog(TypeBon.bcClient)
		End Using
	End Sub

	Private Sub cmd_ClientComConsult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientComConsult.Click
		Using frm As New Syvoza.Detail.dtBons2.frmRechBCClient
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_ClientLivrModele_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientLivrModele.Click
		Using frm As New Syvoza.Detail.dtBons2.frmSaisieBonClient
			frm.ShowDialog(TypeBon.blClient)
		End Using
	End Sub

	Private Sub cmd_ClientLivrCB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientLivrCB.Click
		Using frm As New Syvoza.Detail.dtBons2.frmSaisieBonClientCB
			frm.ShowDialog(TypeBon.blClient)
		End Using
	End Sub

	''' <summary>
	''' Entry mode on the client order search, set before the modal call as in the supplier
	''' handlers.
	''' </summary>
	Private Sub cmd_ClientLivrCom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientLivrCom.Click
		Using frm As New Syvoza.Detail.dtBons2.frmRechBCClient
			frm.SetModeSaisie()
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_ClientRetModele_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientRetModele.Click
		Using frm As New Syvoza.Detail.dtBons2.frmSaisieBonClient
			frm.ShowDialog(TypeBon.rtClient)
		End Using
	End Sub

	Private Sub cmd_ClientRetCB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientRetCB.Click
		Using frm As New Syvoza.Detail.dtBons2.frmSaisieBonClientCB
			frm.ShowDialog(TypeBon.rtClient)
		End Using
	End Sub

	Private Sub cmd_ClientLivrConsult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientLivrConsult.Click
		Using frm As New Syvoza.Detail.dtBons2.frmRechBLClient
			frm.ShowDialog()
		End Using
	End Sub

	''' <summary>
	''' Opens the same search form as cmd_ClientLivrConsult, also with no argument.
	''' </summary>
	Private Sub cmd_ClientRetConsult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientRetConsult.Click
		Using frm As New Syvoza.Detail.dtBons2.frmRechBLClient
			frm.ShowDialog()
		End Using
	End Sub

	''' <summary>
	''' Two ribbon buttons share this handler; both open the delivery-based invoice search for
	''' blClient.
	''' </summary>
	Private Sub cmd_ClientFactLivr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientSaisieFacture.Click, cmd_ClientFactLivr.Click
		Using frm As New Syvoza.Detail.dtBons2.frmRechBLFactClient
			frm.ShowDialog(TypeBonLivraison.blClient)
		End Using
	End Sub

	Private Sub cmd_ClientAvoirRet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientSaisieAvoir.Click, cmd_ClientAvoirRetour.Click
		Using frm As New Syvoza.Detail.dtBons2.frmRechBLFactClient
			frm.ShowDialog(TypeBonLivraison.rtClient)
		End Using
	End Sub

	''' <summary>
	''' If the free invoice is confirmed, its detail form opens in print mode with frm.IdFact;
	''' IdFact is read while frm is still inside its Using block, before it is disposed.
	''' </summary>
	Private Sub cmd_ClientFactLibre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientFactLibre.Click
		Using frm As New Syvoza.Detail.dtBons2.frmSaisieFactLibre
			If frm.ShowDialog(TypeFact.facClient) = System.Windows.Forms.DialogResult.OK Then
				Using f As New Syvoza.Detail.dtBons2.FrmDetailFaLibre
					f.ShowDialog(frm.IdFact, Syvoza.slBaseGrid.defs.AutoPrintMode.Print)
				End Using
			End If
		End Using
	End Sub

	Private Sub cmd_ClientFactModele_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientFactModele.Click
		Using frm As New Syvoza.Detail.dtBons2.frmSaisieBonClient
			frm.ShowDialog(TypeBon.factClientModele)
		End Using
	End Sub

	''' <summary>
	''' Same two-step path as cmd_ClientFactLibre, but entering a credit note through
	''' TypeFact.avForClientLibre.
	''' </summary>
	Private Sub cmd_ClientAvoirLibre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientAvoirLibre.Click

		Using frm As New Syvoza.Detail.dtBons2.frmSaisieFactLibre
			If frm.ShowDialog(TypeFact.avForClientLibre) = System.Windows.Forms.DialogResult.OK Then
				Using f As New Syvoza.Detail.dtBons2.FrmDetailFaLibre
					f.ShowDialog(frm.IdFact, Syvoza.slBaseGrid.defs.AutoPrintMode.Print)
				End Using
			End If
		End Using
	End Sub

	Private Sub cmd_ClientFactAvoirConsult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientFactAvoirConsult.Click
		Using frm As New Syvoza.Detail.dtBons2.frmRechFAClient
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_ClientReglements_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientReglements.Click
		Using frm As New Syvoza.Detail.dtBons2.frmRechRegl
			frm.ShowDialog()
		End Using
	End Sub

	''' <summary>
	''' No dialog is opened here; invoices and credit notes are produced by one shared call.
	''' </summary>
	Private Sub cmd_ClientFactAuto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ClientFactAuto.Click
		Syvoza.Detail.dtBons2.cCreateFactClient.ProcessFactAvClientAuto()
	End Sub

	Private Sub cmd_StockConsultMod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_StockConsultMod.Click
		Using frm As New slStock.frmModeleRech
			frm.ShowDialog()
		End Using
	End Sub

	''' <summary>
	''' frmRepartStock takes False here and True in cmd_StockComFournRepart_Click, which chooses
	''' which distribution it shows.
	''' </summary>
	Private Sub cmd_StockRepart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_StockRepart.Click
		Using frm As New Syvoza.slReport.frmRepartStock
			frm.ShowDialog(False)
		End Using
	End Sub

	''' <summary>
	''' GetCode is called again after each display, so articles can be looked up one after another
	''' until it returns False; idArt and code live outside the loop and keep their last values
	''' between rounds.
	''' </summary>
	Private Sub cmd_StockConsultArt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_StockConsultArt.Click
		Dim idArt As Long
		Dim code As String = ""
		Do While Syvoza.slCommun.Utils.GetCode(idArt, code)
			Syvoza.slStock.Utils.DisplayStockArt(idArt, -1)
		Loop
	End Sub

	Private Sub cmd_StockConsultDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_StockConsultDetail.Click
		Using frm As New Syvoza.slStock.frmArticleRecherche
			frm.ShowDialog()
		End Using
	End Sub

	''' <summary>
	''' The handler is attached before the modal call so that ShowBonClient events raised while the
	''' history is open reach this form; the subscription ends with the dialog instance at End
	''' Using.
	''' </summary>
	Private Sub cmd_StockHistArt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_StockHistArt.Click
		Using frm As New Syvoza.Detail.dtStock.frmHistArt
			AddHandler frm.ShowBonClient, AddressOf ShowBonClient

			frm.ShowDialog()
		End Using
	End Sub

	''' <summary>
	''' Like cmd_StockHistArt, but the model history also raises ShowInvent, routed to this form's
	''' ShowInvent.
	''' </summary>
	Private Sub cmd_StockHistMod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_StockHistMod.Click
		Using frm As New Syvoza.Detail.dtStock.frmHistMod
			AddHandler frm.ShowBonClient, AddressOf ShowBonClient
			AddHandler frm.ShowInvent, AddressOf ShowInvent

			frm.ShowDialog()
		End Using
	End Sub

	''' <summary>
	''' Three buttons share this handler; frmStockComRecherche is opened with False here and with
	''' True in cmd_StockComClientConsultDetail_Click.
	''' </summary>
	Private Sub cmd_StockComFournConsultDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_StockComConsultDetail.Click, cmd_MenuStockComFourn.Click, cmd_StockComFournConsultDetail.Click
		Using frm As New Syvoza.Detail.dtStock.frmStockComRecherche
			frm.ShowDialog(False)
		End Using
	End Sub

	Private Sub cmd_StockComFournRepart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_StockComRepart.Click, cmd_StockComFournRepart.Click
		Using frm As New Syvoza.slReport.frmRepartStock
			frm.ShowDialog(True)
		End Using
	End Sub

	''' <summary>
	''' Two buttons share this per-store view.
	''' </summary>
	Private Sub cmd_StockComFournRepartMag_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_StockComRepartMag.Click, cmd_StockComFournRepartMag.Click
		Using frm As New Syvoza.Detail.dtStock.frmRepartStockComMag
			frm.ShowDialog()
		End Using
	End Sub

	''' <summary>
	''' Two buttons share this handler, which opens the same search form as the supplier variant but
	''' passes True.
	''' </summary>
	Private Sub cmd_StockComClientConsultDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_MenuStockComClient.Click, cmd_StockComClientConsultDetail.Click
		Using frm As New Syvoza.Detail.dtStock.frmStockComRecherche
			frm.ShowDialog(True)
		End Using
	End Sub

	''' <summary>
	''' frmRepartStockComClient is opened with False here and with True in
	''' cmd_StockComClientRepartMag_Click.
	''' </summary>
	Private Sub cmd_StockComClientRepart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_StockComClientRepart.Click
		Using frm As New Syvoza.Detail.dtStock.frmRepartStockComClient
			frm.ShowDialog(False)
		End Using
	End Sub

	Private Sub cmd_StockComClientRepartProduit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_StockComClientRepartProduit.Click
		Using frm As New Syvoza.slReport.frmRepartComGC
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_StockComClientRepartMag_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_StockComClientRepartMag.Click
		' The client distribution, per store (cmd_StockComClientRepart shows it with False).
		Using frm As New Syvoza.Detail.dtStock.frmRepartStockComClient
			frm.ShowDialog(True)
		End Using
	End Sub

	''' <summary>
	''' The entry form and the search form (cmd_StockSeuilVerif) are opened without arguments and
	''' refresh nothing here after closing.
	''' </summary>
	Private Sub cmd_StockSeuilSaisie_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_StockSeuilSaisie.Click
		Using frm As New Syvoza.Detail.dtStock.frmSeuilSaisie
			frm.ShowDialog()
		End Using
	End Sub

	Private Sub cmd_StockSeuilVerif_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_StockSeuilVerif.Click
		Using frm As New Syvoza.Detail.dtStock.frmSeuilRech
			frm.ShowDialog()
		End Using
	End Sub

End Class
