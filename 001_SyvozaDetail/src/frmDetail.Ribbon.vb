' Wires the main window's ribbon buttons and menu items to the stock, statistics, till, label,
' loyalty, tools and help screens. Most handlers open one dialog modally inside a Using block, so
' it is disposed as soon as it closes, and some pass a mode value that lets one form serve both
' purchases and sales. A few handlers do the work themselves: resetting stock thresholds and sales
' objectives through stored procedures, closing a store's workstations through a data context,
' importing vouchers and normalising mobile numbers. Several destructive actions first ask for
' stores through the shared selector, then for confirmation, and do nothing if either step is
' declined. The dashboard is kept in a form field and shown modelessly, unlike the other screens
' opened here.
Imports System.IO
Partial Public Class frmDetail
    Inherits slCommun.frmMain

    Private du As String

    ''' <summary>
    ''' Three guards come in turn: the shared store selector must return True, a level must be
    ''' picked from the list, and the confirmation must be answered Yes. Stopping at any step leaves
    ''' the thresholds untouched.
    ''' </summary>
    Private Sub cmd_StockSeuilRAZ_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StockSeuilRAZ.Click
        '=== raz seuil et niveaux
        If slCommun.defs.gMagSelector.SelectMultiElem() Then
            ' Each entry pairs a resource text with the level number 1, 2 or 3. The number of the
            ' chosen entry is what comes back as ResultValue and is cast to Integer below.
            Dim al As New ArrayList
            al.Add(New slTools.ListItem(My.Resources.TxtNiveau1, 1))
            al.Add(New slTools.ListItem(My.Resources.TxtNiveau2, 2))
            al.Add(New slTools.ListItem(My.Resources.TxtNiveau3, 3))
            Using lst As New slTools.frmList
                If (lst.ShowDialog(My.Resources.TxtNiveauARemettreAZero,
                                  al, "Value", "ID") = DialogResult.OK) Then
                    ' The chosen level fills the {0} slot of the confirmation text, and the
                    ' selector's Title is passed as the next message argument.
                    If slTools.SyvozaMessage.Show(String.Format(My.Resources.TxtConfirmezVousLaMiseA0DesSeuilsDeNiveau0PourLeSMagasin, CInt(lst.ResultValue)),
                                  slCommun.defs.gMagSelector.Title, "Confirmation",
                                  slTools.SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        ' CleanSeuil receives only the level, as its "level" parameter; for
                        ' example, picking the second entry sends 2.
                        slCommun.SqlUtils.ExecSimpleProc("CleanSeuil", "level", CInt(lst.ResultValue))
                    End If
                End If
            End Using
            al.Clear()
        End If
    End Sub

    Private Sub cmd_StockSeuilImport_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StockSeuilImport.Click
        '=== Seuil import
        Using dlg As New dtStock.frmImportSeuil
            dlg.ShowDialog()
        End Using
    End Sub

    Private Sub cmd_StockInventPrepare_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StockInventPrepare.Click
        '=== invent preparation
        Using frm As New slStock.frmPrepareInvent
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub cmd_StockInventEdit_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StockInventEdit.Click
        '=== invent edition, validation et comparaison avec base centrale
        Using frm As New slStock.frmInventStock
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub cmd_StockInventSaisie_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StockInventSaisie.Click

        ' The same inventory form serves two buttons. This one passes True as the first flag, the
        ' comparison button below passes False, and both pass False as the second flag.
        Using frm As New slStock.frmInvent
            frm.ShowDialog(True, False)
        End Using
    End Sub

    Private Sub cmd_StockInventCompare_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StockInventCompare.Click

        Using frm As New slStock.frmInvent
            frm.ShowDialog(False, False)
        End Using

    End Sub

    ''' <summary>
    ''' The four statistics consultation buttons share ShowStatRecherche and differ only in the
    ''' TypeStatEnum value they pass: Achats, Ventes, ComparaisonCa or ComparaisonAchats.
    ''' </summary>
    Private Sub cmd_StatAConsultation_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatAConsultation.Click

        ShowStatRecherche(slCommun.defs.TypeStatEnum.Achats)

    End Sub

    Private Sub cmd_StatVConsultation_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatVConsultation.Click

        ShowStatRecherche(slCommun.defs.TypeStatEnum.Ventes)

    End Sub

    Private Sub cmd_CompStatV_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatCompBaseV.Click

        ShowStatRecherche(slCommun.defs.TypeStatEnum.ComparaisonCa)

    End Sub

    Private Sub cmd_CompStatA_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatCompBaseA.Click

        ShowStatRecherche(slCommun.defs.TypeStatEnum.ComparaisonAchats)

    End Sub

    ''' <summary>
    ''' Being Overridable, this can be replaced in a derived window. The configuration manager's
    ''' IsToto flag decides which of the two search forms opens, and either one receives the same
    ''' mode.
    ''' </summary>
    Protected Overridable Sub ShowStatRecherche(ByVal mode As slCommun.defs.TypeStatEnum)
        '--- affiche recherche stat 
        'recherche suivant option définie en config
        If slConnect.defs.gDBConfigMgr.IsToto Then
            Using frm As New dtStat.frmStatRechercheCopyToto
                frm.ShowDialog(mode)
            End Using
        Else
            Using frm As New dtStat.frmStatRecherche
                Dim res As DialogResult = frm.ShowDialog(mode)
            End Using
        End If

    End Sub
    Private Sub cmd_StockStatVConsultation_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StockStatVConsultation.Click
        Using frm As New dtStat.frmStockStatV

            frm.ShowDialog()
        End Using
    End Sub

    Private Sub cmd_StatARepartition_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatARepartition.Click

        ' Repartition, hit parade and history each reuse one form for both sides. The purchase
        ' button opens it with Achats and the sales button with Ventes.
        Using frm As New slReport.frmRepartStat
            frm.ShowDialog(slCommun.defs.TypeStatEnum.Achats)
        End Using

    End Sub

    Private Sub cmd_StatVRepartition_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatVRepartition.Click

        Using frm As New slReport.frmRepartStat
            frm.ShowDialog(slCommun.defs.TypeStatEnum.Ventes)
        End Using

    End Sub


    Private Sub cmd_StatAHitParade_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatAHitParade.Click

        Using frm As New dtStat.frmHitParade

            frm.ShowDialog(slCommun.defs.TypeStatEnum.Achats)
        End Using
    End Sub

    Private Sub cmd_StatVHitParade_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatVHitParade.Click

        Using frm As New dtStat.frmHitParade
            frm.ShowDialog(slCommun.defs.TypeStatEnum.Ventes)
        End Using
    End Sub

    Private Sub cmd_StatAHistorique_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatAHistorique.Click

        Using frm As New dtStat.frmStatHistorique
            frm.ShowDialog(slCommun.defs.TypeStatEnum.Achats)
        End Using
    End Sub

    Private Sub cmd_StatVHistorique_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatVHistorique.Click

        Using frm As New dtStat.frmStatHistorique
            frm.ShowDialog(slCommun.defs.TypeStatEnum.Ventes)
        End Using

    End Sub

    Private Sub cmd_StatVRemises_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatVRemises.Click


        Using frm As New dtStat.frmStatRemises
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_StatVArtSpe_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatVArtSpe.Click

        Using frm As New dtStat.frmStatArticlesSpeciaux
            ' The special-articles form is opened with the Majoration article type.
            frm.ShowDialog(slBase.TypeArticleSpecial.Majoration)
        End Using

    End Sub

    Private Sub cmd_StatVRepartPass_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatVRepartPass.Click

        Using frm As New dtStat.frmPassageRepart
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_StatCASyntVente_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatCASyntVente.Click

        Using frm As New dtStat.frmCASyntVente

            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_StatCAVendeur_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatCAVendeur.Click

        Using frm As New dtStat.frmSyntCAVendeur

            frm.ShowDialog()

        End Using

    End Sub

    ''' <summary>
    ''' Handles both the ribbon button and the cmd_StatVenteEvolMenu menu entry, so both open the
    ''' same form.
    ''' </summary>
    Private Sub cmd_StatVentesEvolution_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatVentesEvolution.Click, cmd_StatVenteEvolMenu.Click

        Using frm As New dtStat.frmVentesEvolutionMag

            frm.ShowDialog()
        End Using
    End Sub

    Private Sub cmd_StatVentesEvolutionGC_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatVenteEvolutionGC.Click

        Using frm As New dtStat.frmVentesEvolutionClient

            frm.ShowDialog()
        End Using
    End Sub
    Private Sub cmd_StatVenteEvolutionCA_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatVenteEvolutionCA.Click

        Using frm As New dtStat.frmCAEvolution

            frm.ShowDialog()
        End Using

    End Sub
    Private Sub cmd_StatPassageEvolution_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatPassageEvolution.Click

        Using frm As New dtStat.frmPassageEvolution

            frm.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' Handles both the ribbon button and the cmd_StatObjMenu entry.
    ''' </summary>
    Private Sub cmd_StatCAObj_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatCAObj.Click, cmd_StatObjMenu.Click
        Using frm As New dtStat.frmSaisieObj
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_StatCACompObj_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatCACompObj.Click

        Using frm As New dtStat.frmCompareObjCA
            frm.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' Clears sales objectives over a date range. It needs a confirmed store selection, a date
    ''' range accepted with OK and a Yes to the prompt; any other answer ends the handler without
    ''' deleting anything.
    ''' </summary>
    Private Sub cmd_StatCAObjRAZ_Click(sender As System.Object, e As System.EventArgs) Handles cmd_StatCAObjRAZ.Click

        If slCommun.defs.gMagSelector.SelectMultiElem Then
            ' frmEnterDates supplies both the date strings shown in the prompt and the Date values
            ' passed to the procedure.
            Using frm As New slTools.frmEnterDates
                If frm.ShowDialog() = DialogResult.OK Then
                    If slTools.SyvozaMessage.Show(
                        String.Format("Confirmez-vous l'effacement des objectifs pour le(s) magasin(s): {0} sur la période du {1} au {2} ?",
                            slCommun.defs.gMagSelector.Title, frm.StartDateStr, frm.EndDateStr), "Confirmation",
                        slTools.SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                        ' The status window stays up while the deletions run, and it is hidden
                        ' before the Using block disposes it.
                        Using status As New slTools.frmStatus
                            status.Show("Opération en cours ...")
                            ' DeleteObjectif is called once per selected store, each time with
                            ' that store's "id" column and the same start and end dates. With
                            ' three stores selected, the procedure runs three times. Each call
                            ' stands alone, so stores processed before an exception stay cleared.
                            For i As Integer = 0 To slCommun.defs.gMagSelector.SelectedElemCount - 1
                                slCommun.SqlUtils.ExecSimpleProc("DeleteObjectif", "idMag", CInt(slCommun.defs.gMagSelector.SelectedElemList.Item(i)("id")),
                                                    "dateDebut", frm.StartDate, "DateFin", frm.EndDate)
                            Next

                            status.Hide()
                        End Using
                    End If
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Runs three fiscal checks before opening the till statistics. Each one only produces a
    ''' message, and the form opens whatever they report.
    ''' </summary>
    Private Sub cmd_CaisseRech_Click(sender As System.Object, e As System.EventArgs) Handles cmd_CaisseRech.Click

        Dim filePath As String
        ' When DetectPeriodeChange returns True, a notice says the fiscal period has changed and
        ' the previous one should be closed.
        If dtStat.ClotureMgr.DetectPeriodeChange Then Call slTools.SyvozaMessage.Show("Le changement de période fiscale a été effectué.", "Ne tardez pas pour clôturer la précédente période fiscale.", "Changement de période")
        '=== test archivage
        If dtStat.ClotureMgr.MustArchive Then
            ' Shown when MustArchive reports that the previous year was closed without its yearly
            ' archive.
            Call slTools.SyvozaMessage.Show("Vous avez clôturé l'exercice précédent, mais l'archivage annuel de votre base n'a pas été effectué.",
                                            "Vous avez l'obligation légale d'archiver vos données pour chaque exercice.",
                                            "Ouvrez le menu de Syvoza Server via un clic droit sur son icône et lancez l'opération d'archivage.",
                                            "Alerte archivage")
        End If
        '=== test cloture
        filePath = dtStat.ClotureMgr.CheckPreviousCloture

        ' The value from CheckPreviousCloture is used as message text. A non-zero Length converts
        ' to True and the text is shown as the alert; a zero Length converts to False and no alert
        ' appears.
        If filePath.Length Then Call slTools.SyvozaMessage.Show(filePath, "Alerte clôture")

        Using frm As New slCaisse.frmCaisseStat
            frm.ShowDialog()

        End Using

    End Sub

    Private Sub cmd_CsValidMultiMag_Click(sender As System.Object, e As System.EventArgs) Handles cmd_CsValidMultiMag.Click

        Using frm As New frmCaisseValidStats
            frm.ShowDialog()
        End Using

    End Sub
    ''' <summary>
    ''' Avoirs, acomptes and gift cards share frmAvAc. Only the TypeRegl value passed to ShowDialog
    ''' selects which kind of payment it lists.
    ''' </summary>
    Private Sub cmd_CaisseAvoirs_Click(sender As System.Object, e As System.EventArgs) Handles cmd_CaisseAvoirs.Click
        Using frm As New slCaisse.frmAvAc
            frm.ShowDialog(slBase.TypeRegl.Avoir)
        End Using
    End Sub

    Private Sub cmd_CaisseAcomptes_Click(sender As System.Object, e As System.EventArgs) Handles cmd_CaisseAcomptes.Click
        '=== listes des acomptes
        Using frm As New slCaisse.frmAvAc
            frm.ShowDialog(slBase.TypeRegl.AcompteClient)
        End Using
    End Sub
    Private Sub cmd_CaisseBonsMairie_Click(sender As System.Object, e As System.EventArgs) Handles cmd_CaisseBonsMairie.Click
        '=== list des bons mairie
        Using frm As New frmBonMairie
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub cmd_CaisseCarteCadeau_Click(sender As System.Object, e As System.EventArgs) Handles cmd_CaisseCarteCadeau.Click
        '=== list des cartes cadeaux
        Using frm As New slCaisse.frmAvAc
            frm.ShowDialog(slBase.TypeRegl.GiftCard)
        End Using
    End Sub

    Private Sub cmd_CaisseSortie_Click(sender As System.Object, e As System.EventArgs) Handles cmd_CaisseSortie.Click

        Using frm As New slCaisse.frmSortieCaisse
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub cmd_CaisseRemises_Click(sender As System.Object, e As System.EventArgs) Handles cmd_CaisseRemises.Click
        '=== remises mag
        Using frm As New frmRemises
            frm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' The dashboard is held in frmTableauBord rather than a Using block, because Show returns at
    ''' once and the form must outlive this handler.
    ''' </summary>
    Private Sub cmd_CaisseTB_Click(sender As System.Object, e As System.EventArgs) Handles cmd_CaisseTB.Click

        ' On first opening, the rights check decides whether the new form is shown. On refusal,
        ' the form is disposed and the field reset to Nothing, so the next click starts again from
        ' scratch.
        If frmTableauBord Is Nothing Then
            frmTableauBord = New slCaisse.frmCaisseTB

            '=== tester si on peut afficher le tabeau de bord
            If frmTableauBord.CheckRightsBeforeShow Then
                frmTableauBord.Show()
            Else
                frmTableauBord.Dispose()
                frmTableauBord = Nothing
            End If
        ElseIf Not frmTableauBord.Visible Then
            ' The field still holds a form that is no longer visible, so it is replaced by a fresh
            ' instance, and this branch shows it without repeating the rights check. When the
            ' existing dashboard is still visible, neither branch runs and the click does nothing.
            frmTableauBord.Dispose()
            frmTableauBord = New slCaisse.frmCaisseTB
            frmTableauBord.Show()
        End If

    End Sub

    Private Sub cmd_CaisseChequeDiff_Click(sender As System.Object, e As System.EventArgs) Handles cmd_CaisseChequeDiff.Click

        Using frm As New slCaisse.frmEchChqDiff
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_Pointeuse_Click(sender As System.Object, e As System.EventArgs) Handles cmd_Pointeuse.Click

        Using frm As New frmRechPointeuse
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_CaisseReassort_Click(sender As System.Object, e As System.EventArgs) Handles cmd_CaisseReassort.Click

        Using frm As New frmReassort
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_CaisseVentesDiff_Click(sender As System.Object, e As System.EventArgs) Handles cmd_CaisseVentesDiff.Click


        Using frm As New slCaisse.frmVentesDiff
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub cmd_CaisseVentesAnnulees_Click(sender As System.Object, e As System.EventArgs) Handles cmd_CaisseVentesAnnulees.Click

        Using frm As New frmVentesAnnulees
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub cmd_CaisseServices_Click(sender As System.Object, e As System.EventArgs) Handles cmd_CaisseServices.Click

        Using frm As New slCaisse.frmRechService
            frm.ShowDialog()
        End Using


    End Sub

    Private Sub cmd_MergeVendeurs_Click(sender As System.Object, e As System.EventArgs) Handles cmd_MergeVendeurs.Click
        '=== fusion vendeur

        Using frm As New frmMergeVendeurs
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub cmd_Vendeurs_Click(sender As System.Object, e As System.EventArgs) Handles cmd_Vendeurs.Click
        '=== rech des vendeurs
        Using frm As New frmVendeursDet
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub cmd_Cloture_Click(sender As System.Object, e As System.EventArgs) Handles cmd_Cloture.Click

        Using frm As New dtStat.frmClotureFiscale
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_ClotureVisu_Click(sender As System.Object, e As System.EventArgs) Handles cmd_ClotureVisu.Click

        Using frm As New dtStat.frmVisualisationFiscale
            frm.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' Closes a store for good: once its workstations are marked closed (Poste.isClosed), the till
    ''' refuses to start on them. The store is chosen from the list, then confirmed.
    ''' </summary>
    Private Sub cmd_CloseMag_Click(sender As System.Object, e As System.EventArgs) Handles cmd_CloseMag.Click

        ' NoStorage is set before the list opens. Any result other than Cancel continues: Result
        ' is used as the store's display text and ResultValue as its id.
        Using frm As New slCommun.frmMagList
            frm.NoStorage = True
            If frm.ShowDialog("Magasin à fermer") = DialogResult.Cancel Then
                Return
            End If

            If slTools.SyvozaMessage.Show(
                String.Format("Confirmez-vous la fermeture du magasin {0} ? Ses caisses ne pourront plus démarrer.", frm.Result), "Fermeture de magasin",
                slTools.SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                ' The count covers only the workstations changed by this call, so it is 0 when
                ' every one was already closed.
                Dim nb = CloseMagPostes(CInt(frm.ResultValue))
                slTools.SyvozaMessage.Show(String.Format("{0} poste(s) du magasin {1} fermé(s).", nb, frm.Result), "Fermeture de magasin")
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Marks every workstation of the store closed and returns how many were closed.
    ''' </summary>
    Public Shared Function CloseMagPostes(ByVal idMag As Integer) As Integer
        ' Being Shared, this opens its own data context on the configured connection string and
        ' disposes it on return, so it needs no form instance.
        Using dc As New ECaisse.dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' Only this store's workstations that are not yet closed are loaded. ToList fixes the
            ' set, so the count returned later matches the rows that were updated.
            Dim postes = (From p In dc.Postes Where p.idMag = idMag AndAlso Not p.isClosed).ToList
            For Each p In postes
                p.isClosed = True
            Next
            ' All flags are written in one SubmitChanges. With 5 workstations of which 2 were
            ' already closed, 3 rows are updated and 3 is returned; an id matching no workstation
            ' gives an empty list and returns 0.
            dc.SubmitChanges()
            Return postes.Count
        End Using
    End Function

    Private Sub LaunchEtiqEditor()

        Try
            ' Shell starts etiq.exe by bare name and returns without waiting. A missing executable
            ' raises FileNotFoundException, which becomes the error message below. The article,
            ' parcel and loyalty editor buttons all come through here.
            Shell("etiq.exe", AppWinStyle.NormalFocus)

        Catch ex As FileNotFoundException
            slTools.SyvozaMessage.Show(My.Resources.ErrorLeProgrammeEtiqExeNAPuEtreTrouveVerifiezVotreInstallation,
                My.Resources.TitleEditeurDEtiquettes, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' EtiqSelectDefault receives the article label type here; the parcel and loyalty-card buttons
    ''' pass Colis and FidCard.
    ''' </summary>
    Private Sub cmd_EtiqChoose_Click(sender As System.Object, e As System.EventArgs) Handles cmd_EtiqChoose.Click
        EtiqSelectDefault(slEtiq.typeEtiqEnum.Articles)
    End Sub

    Private Sub cmd_EtiqPrint_Click(sender As System.Object, e As System.EventArgs) Handles cmd_EtiqPrint.Click

        ' The ribbon print buttons pass True as the third StartPrint flag, while the list dialogs
        ' below pass False. The second flag is True for the preview buttons and False for direct
        ' printing.
        slEtiq.cEtiqPrint.StartPrint(slBase.EtiqPrintOpt.Enseigne, False, True)

    End Sub

    Private Sub cmd_EtiqPreview_Click(sender As System.Object, e As System.EventArgs) Handles cmd_EtiqPreview.Click

        slEtiq.cEtiqPrint.StartPrint(slBase.EtiqPrintOpt.Enseigne, True, True)

    End Sub

    ''' <summary>
    ''' The article print list is deleted only when the store selection returns True.
    ''' </summary>
    Private Sub cmd_EtiqClear_Click(sender As System.Object, e As System.EventArgs) Handles cmd_EtiqClear.Click
        '=== clear etiq print list
        If slCommun.defs.gMagSelector.SelectMultiElem Then slEtiq.Utils.DeleteEtiqList()

    End Sub

    Private Sub cmd_EtiqEditList_Click(sender As System.Object, e As System.EventArgs) Handles cmd_EtiqEditList.Click
        '=== etiq liste

        Using frm As New slEtiq.frmEtiqList
            ' Both print paths from the list pass False as the third flag, unlike the ribbon
            ' buttons. Any other result, including Cancel, closes the list without printing.
            Select Case frm.ShowDialog()
                Case DialogResult.Retry ' imprimer sans visu
                    slEtiq.cEtiqPrint.StartPrint(slBase.EtiqPrintOpt.Enseigne, False, False)

                Case DialogResult.Yes ' Lance impression avec visu
                    slEtiq.cEtiqPrint.StartPrint(slBase.EtiqPrintOpt.Enseigne, True, False)

                Case Else

            End Select
        End Using

    End Sub

    Private Sub cmd_EtiqOptions_Click(sender As System.Object, e As System.EventArgs) Handles cmd_EtiqOptions.Click
        '=== etiq options

        Using frm As New slEtiq.frmOptEtiqSort
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_EtiqEdit_Click(sender As System.Object, e As System.EventArgs) Handles cmd_EtiqEdit.Click

        LaunchEtiqEditor()

    End Sub

    Private Sub cmd_EtiqChooseColis_Click(sender As System.Object, e As System.EventArgs) Handles cmd_EtiqChooseColis.Click
        EtiqSelectDefault(slEtiq.typeEtiqEnum.Colis)
    End Sub

    Private Sub cmd_EtiqPrintColis_Click(sender As System.Object, e As System.EventArgs) Handles cmd_EtiqPrintColis.Click

        slEtiq.cEtiqPrint.StartPrint(slBase.EtiqPrintOpt.Colis, False, True)

    End Sub

    Private Sub cmd_EtiqPreviewColis_Click(sender As System.Object, e As System.EventArgs) Handles cmd_EtiqPreviewColis.Click
        slEtiq.cEtiqPrint.StartPrint(slBase.EtiqPrintOpt.Colis, True, True)

    End Sub

    Private Sub cmd_EtiqEditListColis_Click(sender As System.Object, e As System.EventArgs) Handles cmd_EtiqEditListColis.Click
        '=== etiq liste

        Using frm As New slEtiq.frmColisList
            ' Uses the same Retry and Yes mapping as the article list, applied to the Colis print
            ' option.
            Select Case frm.ShowDialog()
                Case DialogResult.Retry ' imprimer sans visu
                    slEtiq.cEtiqPrint.StartPrint(slBase.EtiqPrintOpt.Colis, False, False)

                Case DialogResult.Yes ' Lance impression avec visu
                    slEtiq.cEtiqPrint.StartPrint(slBase.EtiqPrintOpt.Colis, True, False)

                Case Else

            End Select
        End Using
    End Sub

    ''' <summary>
    ''' Uses the same store-selection guard as the article clear, for the parcel list.
    ''' </summary>
    Private Sub cmd_EtiqClearColis_Click(sender As System.Object, e As System.EventArgs) Handles cmd_EtiqClearColis.Click
        '=== clear etiq print list
        If slCommun.defs.gMagSelector.SelectMultiElem Then slEtiq.Utils.DeleteColisList()
    End Sub

    Private Sub cmd_EtiqEditColis_Click(sender As System.Object, e As System.EventArgs) Handles cmd_EtiqEditColis.Click
        LaunchEtiqEditor()
    End Sub

    Private Sub cmd_FidelRech_Click(sender As System.Object, e As System.EventArgs) Handles cmd_FidelRech.Click
        ' The manager is not in a Using block; Dispose is called explicitly once RechFidel
        ' returns.
        Dim fid As New slFidele.cFidelMgr

        fid.RechFidel()
        fid.Dispose()
    End Sub

    Private Sub cmd_FidelRechProduit_Click(sender As System.Object, e As System.EventArgs) Handles cmd_FidelRechProduit.Click

        Using frm As New frmFidelRechProduit
            frm.ShowDialog()
        End Using

    End Sub
    Private Sub cmd_FidelRechExt_Click(sender As System.Object, e As System.EventArgs) Handles cmd_FidelRechExt.Click

        Using frm As New frmFidelRecherche
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_FidelDefaultModel_Click(sender As System.Object, e As System.EventArgs) Handles cmd_FidelDefaultModel.Click
        EtiqSelectDefault(slEtiq.typeEtiqEnum.FidCard)
    End Sub

    Private Sub cmd_FidelNouvelCarte_Click(sender As System.Object, e As System.EventArgs) Handles cmd_FidelNouvelCarte.Click

        Using frm As New slFidele.frmClient
            frm.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' The new-card buttons use New_FidCard and the search buttons use All_FidCard. Each pair has a
    ''' preview (True) and a direct print (False) variant, and all four pass False as the third
    ''' flag.
    ''' </summary>
    Private Sub cmd_FidelNouvelVisuCartes_Click(sender As System.Object, e As System.EventArgs) Handles cmd_FidelNouvelVisuCartes.Click

        slEtiq.cEtiqPrint.StartPrint(slBase.EtiqPrintOpt.New_FidCard, True, False)

    End Sub

    Private Sub cmd_FidelNouvelPrint_Click(sender As System.Object, e As System.EventArgs) Handles cmd_FidelNouvelPrint.Click

        slEtiq.cEtiqPrint.StartPrint(slBase.EtiqPrintOpt.New_FidCard, False, False)

    End Sub

    Private Sub cmd_FidelRechVisuCartes_Click(sender As System.Object, e As System.EventArgs) Handles cmd_FidelRechVisuCartes.Click

        slEtiq.cEtiqPrint.StartPrint(slBase.EtiqPrintOpt.All_FidCard, True, False)

    End Sub

    Private Sub cmd_FidelRechPrint_Click(sender As System.Object, e As System.EventArgs) Handles cmd_FidelRechPrint.Click

        slEtiq.cEtiqPrint.StartPrint(slBase.EtiqPrintOpt.All_FidCard, False, False)

    End Sub

    Private Sub cmd_FidelEditor_Click(sender As System.Object, e As System.EventArgs) Handles cmd_FidelEditor.Click

        LaunchEtiqEditor()

    End Sub

    Private Sub cmd_FidelRechDelete_Click(sender As System.Object, e As System.EventArgs) Handles cmd_FidelRechDelete.Click
        ' Deletes the All_FidCard print list directly, with no store selection or confirmation
        ' step.
        slEtiq.Utils.DeleteFidelPrintList(slBase.EtiqPrintOpt.All_FidCard)
    End Sub

    Private Sub cmd_FidelMerge_Click(sender As System.Object, e As System.EventArgs) Handles cmd_FidelMerge.Click

        Using frm As New slFidele.frmMergeFidel
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_FidelSMSBatch_Click(sender As System.Object, e As System.EventArgs) Handles cmd_FidelSMSBatch.Click

        Using frm As New slFidele.frmSMSBatchList
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_FidelSMSModel_Click(sender As System.Object, e As System.EventArgs) Handles cmd_FidelSMSModel.Click

        Using frm As New slFidele.frmSMSModelList
            frm.ShowDialog(False)
        End Using

    End Sub

    Private Sub cmd_BonAchatRecherche_Click(sender As System.Object, e As System.EventArgs) Handles cmd_BonAchatRecherche.Click

        Using frm As New slFidele.frmRechBonAchatFidel
            ' The voucher search is switched to Stat mode before it is shown.
            frm.SelectionMode = slFidele.frmRechBonAchatFidel.mode.Stat
            frm.ShowDialog()
        End Using


    End Sub

    Private Sub cmd_BonAchatImport_Click(sender As System.Object, e As System.EventArgs) Handles cmd_BonAchatImport.Click
        Dim fileName As String
        Dim res As String

        Using dlg As New OpenFileDialog

            dlg.Title = "Sélectionnez le fichier contenant les bons d'achat à importer."
            ' The dialog opens in the data folder under the application directory and filters on
            ' csv files first.
            dlg.InitialDirectory = Application.StartupPath & "\data"
            dlg.Filter = "Fichiers csv(*.csv)|*.csv|All files (*.*)|*.*"
            If dlg.ShowDialog = DialogResult.OK Then
                fileName = dlg.FileName
            Else
                ' Cancelling leaves before any import, and exiting inside the Using block still
                ' disposes the dialog.
                Exit Sub
            End If

        End Using
        '=== fileName contient le fichier selectionne
        res = slFidele.cBonAchatMgr.Import(fileName, False)
        ' Import returns Nothing on success and an error text otherwise, which is shown as the
        ' second line of the error message.
        If res Is Nothing Then
            Call slTools.SyvozaMessage.Show("Importation réussie", "Importation bons d'achat")
        Else
            Call slTools.SyvozaMessage.Show("Erreur d'importation", res, "Importation bons d'achat",
                                            slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub cmd_BonAchatAutomatique_Click(sender As System.Object, e As System.EventArgs) Handles cmd_BonAchatAutomatique.Click

        Using frm As New slFidele.frmRechBonAchatAuto
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_FidelNormalizeMobile_Click(sender As System.Object, e As System.EventArgs) Handles cmd_FidelNormalizeMobile.Click
        '=== normalisation des numeros mobiles dans les fiches client
        Dim startDate As Date = Date.Now
        '=== demander la date a partir de laquelle il faut activer la normalisation

        If slTools.cTools.EnterDate("Normaliser les fiches créées après le:", startDate) Then
            ' NormalizeMobile receives the date confirmed in the prompt; the variable starts at
            ' the current date. As with the voucher import, Nothing means success and any other
            ' value is the error text shown.
            Dim res As String = slFidele.cFidelMgr.NormalizeMobile(startDate)

            If res Is Nothing Then
                Call slTools.SyvozaMessage.Show("Normalisation terminée", "Normalisation mobiles")
            Else
                Call slTools.SyvozaMessage.Show("Erreur durant la normalisation", res, "Normalisation mobiles")
            End If
        End If
    End Sub

    Protected Overrides Sub OpenMessages()
        ' The message timer is stopped before the modal message list opens, and the base
        ' OpenMessages runs only after that list has closed.
        myTransferMgr.StopMessageTimer()

        Using frm As New slStVt.frmMessage
            frm.ShowDialog()
        End Using

        MyBase.OpenMessages()
    End Sub

    Protected Overrides Function ShowOptions() As System.Windows.Forms.DialogResult
        '=== Option
        Using dlg As New frmOptions2

            ' Only an OK result triggers the follow-up steps. Data sync and image transfer run
            ' when the dialog flags them as needed, then the background takes the colour stored on
            ' the current workstation, read as an ARGB integer. Any other result returns Cancel
            ' without touching the window.
            If dlg.ShowDialog() = DialogResult.OK Then
                If dlg.MustUpdateData Then Call SyncData()
                If dlg.MustUpdateImages Then Call StartImageFileTransfer()
                '=== changer la couleur du fond
                Me.TableLayoutPanel1.BackColor = Color.FromArgb(slBase.defs.MyPoste.MainWindowBackColor)
                Return DialogResult.OK
            Else
                Return DialogResult.Cancel
            End If
        End Using
    End Function

    Private Sub cmd_ToolsConfig_Click(sender As System.Object, e As System.EventArgs) Handles cmd_ToolsConfig.Click
        ' SetTitle runs whether the options were accepted or cancelled.
        ShowOptions()
        SetTitle()
    End Sub

    Private Sub cmd_ToolsMail_Click(sender As System.Object, e As System.EventArgs) Handles cmd_ToolsMail.Click
        '=== lire mail
        OpenMessages()
    End Sub

    Private Sub cmd_ToolsNewMail_Click(sender As System.Object, e As System.EventArgs) Handles cmd_ToolsNewMail.Click

        NewMessage()
    End Sub

    Private Sub cmd_ToolsPurge_Click(sender As System.Object, e As System.EventArgs) Handles cmd_ToolsPurge.Click

        Using frm As New frmDelete

            frm.ShowDialog()
        End Using
    End Sub

    Private Sub cmd_ToolsMailSent_Click(sender As System.Object, e As System.EventArgs) Handles cmd_ToolsMailSent.Click
        '=== sent mail
        Using frm As New slStVt.frmMessageSent
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub cmd_Tools_SyvozaStatsQRCode_Click(sender As System.Object, e As System.EventArgs) Handles cmd_Tools_SyvozaStatsQRCode.Click

        Using frm As New frmBarCode
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_HelpAbout_Click(sender As System.Object, e As System.EventArgs) Handles cmd_HelpAbout.Click

        Using dlg As New frmAbout
            ' The About dialog is owned by this window. Retry starts the web update, Ignore starts
            ' the remote-support download, and any other result does nothing.
            Select Case dlg.ShowDialog(Me)
                Case DialogResult.Retry
                    ProcessWebUpdate()
                Case DialogResult.Ignore
                    slCommun.cTeamViewer.DownloadTeamViewer()
                Case Else

            End Select
        End Using
    End Sub

    Private Sub cmd_HelpContents_Click(sender As System.Object, e As System.EventArgs) Handles cmd_HelpContents.Click, btHelp.Click
        ' Handles both the ribbon entry and btHelp, opening the help file at its table of
        ' contents.
        Help.ShowHelp(Me, slBase.defs.gHelpFileName, HelpNavigator.TableOfContents)
    End Sub

    Private Sub cmd_HelpWebSyvoza_Click(sender As System.Object, e As System.EventArgs) Handles cmd_HelpWebSyvoza.Click

        Call slTools.cTools.OpenSyvozaWebpage("")

    End Sub

    Private Sub cmd_HelpMailSupport_Click(sender As System.Object, e As System.EventArgs) Handles cmd_HelpMailSupport.Click

        slTools.cTools.SendEmail("support@helpdesk.example")

    End Sub

    Private Sub cmd_HelpTrace_Click(sender As System.Object, e As System.EventArgs) Handles cmd_HelpTrace.Click

        Try
            ' Unlike the label editor, traceconfig.exe is looked up by full path in the
            ' application directory. That directory is inserted into the error text when the file
            ' is missing.
            Shell(IO.Path.Combine(Application.StartupPath, "traceconfig.exe"), AppWinStyle.NormalFocus)

        Catch ex As FileNotFoundException
            slTools.SyvozaMessage.Show(String.Format(My.Resources.ErrorLeProgramme0TraceconfigExeNAPuEtreTrouve, Application.StartupPath),
                My.Resources.TitleCommandeImpossible, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
