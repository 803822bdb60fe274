' Fills the options dialog once, when the form loads, from the global options object, from
' database queries, from per-database registry settings and from the license manager. The work
' runs top to bottom in one handler. Simple check boxes and radio buttons come first, then
' criteria combos and VAT fields. Next come two rights grids, whose columns come from queries and
' whose rows come from right-string hashtables, and last the Azure, resale-formula, numbering,
' license and FTP settings. Along the way the handler fills shared form fields such as
' reservedMessages, FidelExcludedMagIds, LogoPosition, ttips and the PR control tables. It can
' also insert a numbering row into the database.
Imports System.ComponentModel
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slConnect
Imports Syvoza.slFidele
Imports Syvoza.slTools
Imports Syvoza.slConnect.defs
Imports Syvoza.slBaseGrid
Imports Syvoza.slAzureInterface
Imports IA = C1.Win.C1FlexGrid.ImageAlignEnum

Partial Public Class frmOptions
    Inherits slBase.frmBaseDlg

#Region "Initialisation"

    Private Sub frmOptions_Load( _
     ByVal sender As Object, _
     ByVal e As System.EventArgs) _
     Handles MyBase.Load

        slCommun.Utils.SetTabVisualStyle(dtOptions)

        'Données
        DSOptions.Fill()

        'Options de stocks
        reservedMessages.Add("soldes")
        ' Message words stored here are compared in lowercase elsewhere in the form.
        reservedMessages.Add("fidélité")
        reservedMessages.Add("divers")

        ' The sale message is lowercased before the check, so a stored "Soldes" matches the
        ' built-in "soldes" and is not added a second time.
        If Not reservedMessages.Contains(gGlobalOptions.MessageSolde.ToLower) Then
            reservedMessages.Add(gGlobalOptions.MessageSolde.ToLower)
        End If

        chkUseLong.Checked = gGlobalOptions.UseLongueur
        chkUseEAN.Checked = gGlobalOptions.UseEANFourn
        tbIdCodeEAN.Value = gGlobalOptions.IdEAN
        chkPrefixNumBon.Checked = gGlobalOptions.PrefixNumBon
        chkAutoNumBC.Checked = gGlobalOptions.AutoNumBC
        chkFreeEANCode.Checked = gGlobalOptions.FreeEanCode
        chkRetroViaCentral.Checked = gGlobalOptions.RetroViaCentral
        ' Column, hashtable and key variables are shared by the caisse and poste grid sections
        ' below.
        Dim c As C1.Win.C1FlexGrid.Column
        Dim hTranscoPAccess As Hashtable
        Dim la As PosteAccess
        Dim hTranscoDAccess As Hashtable

        ' A mode matching neither case checks no radio button, so the designer state stays.
        Select Case gGlobalOptions.ModePAArt
            Case ModeModifArticlePA.Libre
                rbPALibre.Checked = True
            Case ModeModifArticlePA.Couleur
                rbPAParCoul.Checked = True
        End Select

        'Formulaire pour logo
        If gGlobalOptions.LogoFileName IsNot Nothing Then
            ' The selector is assigned only when a name is stored, so a Nothing value leaves its
            ' own default.
            ucLogoFileSelector.FileName = gGlobalOptions.LogoFileName
        End If
        LogoPosition = gGlobalOptions.LogoPosition
        chkShowFourn.Checked = gGlobalOptions.ShowFourn
        chkValidStatOnCloture.Checked = gGlobalOptions.AutoValidationStatsVente
        '2021-02-23
        chkBlockDivers.Checked = gGlobalOptions.BloquerVendeurDivers
        chkCaisseShowNMoinsUn.Checked = gGlobalOptions.AfficheCAPrecDansObj
        chkDisplayWebMessages.Checked = gGlobalOptions.DisplayWebMessages
        chkUseFidel.Checked = gGlobalOptions.UseFidel
        chkShareFidelMag.Checked = gGlobalOptions.ShareFidelInMags
        ' The stored value is a semicolon-separated list of shop ids, kept in a form field for
        ' later use.
        FidelExcludedMagIds = gGlobalOptions.FidelExcludedMags
        If String.IsNullOrEmpty(FidelExcludedMagIds) Then
            lblMagExclusions.Text = ""
            tTip.SetToolTip(lblMagExclusions, "")
        Else
            Dim lMagsExcl As New List(Of String)
            ' For "3;7" the loop looks up shops 3 and 7 and shows their two names joined by ", ".
            ' The full text is also set as the tooltip, in case the label is too narrow.
            Dim lIds = FidelExcludedMagIds.Split(";"c)
            For Each MagId In lIds
                lMagsExcl.Add(gMagSelector.ElemName(CInt(MagId)))
            Next
            lblMagExclusions.Text = String.Join(", ", lMagsExcl)
            tTip.SetToolTip(lblMagExclusions, lblMagExclusions.Text)
        End If
        ' The formula control, the shop sharing option and the exclusion button are enabled only
        ' while loyalty is on.
        UcFormuleFidel1.Enabled = gGlobalOptions.UseFidel
        chkShareFidelMag.Enabled = gGlobalOptions.UseFidel
        btExcludeMagFidel.Enabled = gGlobalOptions.UseFidel
        chkFidelForceAdress.Checked = gGlobalOptions.FidelForceAdr
        chkFidelForceMobile.Checked = gGlobalOptions.FidelForceMobile
        chkFidelForceEmail.Checked = gGlobalOptions.FidelForceMail
        chkFidelForceEmailOrMobile.Checked = gGlobalOptions.FidelForceMailOrMobile
        chkFidelSkipRemise.Checked = gGlobalOptions.FidelSkipRemise
        chkFidelUniqueMail.Checked = gGlobalOptions.FidelUniqueMail
        chkFidelUniqueMobile.Checked = gGlobalOptions.FidelUniqueMobile
        chkFidelUniqueMobileSiMailVide.Checked = gGlobalOptions.FidelUniqueMobileSiMailVide

        ' As with the purchase-price mode, a value outside the three cases leaves every radio
        ' button untouched.
        Select Case gGlobalOptions.RenduSurBonAchat
            Case RenduBonAchat.Autorise
                rbRenduBonAchatAutorise.Checked = True
            Case RenduBonAchat.Interdit
                rbRenduBonAchatInterdit.Checked = True
            Case RenduBonAchat.Perdu
                rbRenduBonAchatPerdu.Checked = True
        End Select
        chkDecimalQtt.Checked = gGlobalOptions.DecimalQtt
        chkAvoirGlobal.Checked = gGlobalOptions.AvoirGlobal
        chkAcompteGlobal.Checked = gGlobalOptions.AcompteGlobal
        chkCodeVendeur.Checked = gGlobalOptions.SaisieCodeVendeur
        ' The stored rounding value is used directly as the item index, so it must fall within the
        ' combo's item count.
        cbArrondi.SelectedIndex = gGlobalOptions.ArrondiRemise
        ' The card list is pipe-separated. Splitting an empty string yields one empty item, unlike
        ' the fixed-rate list below, which is guarded by its length test.
        lstCreditCard.Items.AddRange(gGlobalOptions.CardList.Split("|"c))

        If gGlobalOptions.TauxFidelFixes.Length <> 0 Then
            lstTauxFidelFixes.Items.AddRange(gGlobalOptions.TauxFidelFixes.Split("|"c))
        End If

        ' The user controls receive the stored settings objects and set up their own fields from
        ' them.
        UcFormuleFidel1.Initialize(gGlobalOptions.FormuleFidel)

        UcMaxRemise1.Initialize(gGlobalOptions.OptMaxRemise)
        UcFormatInventaire1.Initialize(gGlobalOptions.FormatInventaire)
        '23/03/09 Code EAN carte cadeau
        chkUseEANCarteCadeau.Checked = gGlobalOptions.UseEANCarteCadeau
        tbIDEANCarteCadeau.Text = gGlobalOptions.IdEANCarteCadeau
        tbMailInventInst.Text = gGlobalOptions.mailInventInstantane

        tbMailTicketSubject.Text = gGlobalOptions.mailTicketSubject
        tbMailTicketMessage.Text = gGlobalOptions.mailTicketMessage
        Using dbC As New dcAdminDataContext(gDBConfigMgr.cxString)
            ' collect Criteres 
            Dim lCriteres = (From f In dbC.Criteres
                             Order By f.nom).
            ToDictionary(Function(f) f.id, Function(f) f.nom)

            ' Each combo gets its own list copied from the dictionary, so the three bound controls
            ' do not share one binding position. A -1 "<Aucun>" entry is placed first, so a stored
            ' -1 selects it.
            Dim remiseCombo As List(Of KeyValuePair(Of Integer, String))
            remiseCombo = lCriteres.ToList
            remiseCombo.Insert(0, New KeyValuePair(Of Integer, String)(-1, "<Aucun>"))

            cbCritRemise.DataSource = remiseCombo
            cbCritRemise.DisplayMember = "value"
            cbCritRemise.ValueMember = "key"
            cbCritRemise.SelectedValue = gGlobalOptions.BlockRemiseOnCrit
            Dim articleCombo As List(Of KeyValuePair(Of Integer, String))
            articleCombo = lCriteres.ToList
            articleCombo.Insert(0, New KeyValuePair(Of Integer, String)(-1, "<Aucun>"))
            cbCritVente.DataSource = articleCombo
            cbCritVente.DisplayMember = "value"
            cbCritVente.ValueMember = "key"
            cbCritVente.SelectedValue = gGlobalOptions.BlockArticleOnCrit

            Dim fidelCombo As List(Of KeyValuePair(Of Integer, String))
            fidelCombo = lCriteres.ToList
            fidelCombo.Insert(0, New KeyValuePair(Of Integer, String)(-1, "<Aucun>"))
            cbCritBloqFidel.DataSource = fidelCombo
            cbCritBloqFidel.DisplayMember = "value"
            cbCritBloqFidel.ValueMember = "key"
            cbCritBloqFidel.SelectedValue = gGlobalOptions.BlockFidelOnCrit
            ' Company name, mail and closing date are read from the generic misc option slots.
            tbCompany.Text = cMiscOpt.GetOption(cMiscOpt.MiscOpt.miscStr1)
            tbMail.Text = cMiscOpt.GetOption(cMiscOpt.MiscOpt.miscStr2)
            deDateCloture.Value = cMiscOpt.GetOption(cMiscOpt.MiscOpt.miscDate1)
        End Using

        '14/03/11 Options de stocks
        tbMessageSolde.Text = gGlobalOptions.MessageSolde
        chkAllowSoldesPrivees.Checked = gGlobalOptions.AllowSoldesPrivees

        '2020-01-08 Cartes cadeaux
        tbMoisValiditeCartesCadeau.Value = gGlobalOptions.NbrMoisValiditeCarteCadeau

        ' Zero months means the gift cards have no validity limit. For 12 the box is ticked and
        ' the field enabled, while for 0 both are off.
        chkValiditeCarteCadeau.Checked = gGlobalOptions.NbrMoisValiditeCarteCadeau <> 0
        tbMoisValiditeCartesCadeau.Enabled = gGlobalOptions.NbrMoisValiditeCarteCadeau <> 0

        ' Credit notes follow the same rule, with zero meaning no limit.
        tbMoisValiditeAvoirs.Value = gGlobalOptions.NbrMoisValiditeAvoir
        chkValiditeAvoirs.Checked = gGlobalOptions.NbrMoisValiditeAvoir <> 0
        tbMoisValiditeAvoirs.Enabled = gGlobalOptions.NbrMoisValiditeAvoir <> 0
        '2020-09-03 multiple TVA
        If gGlobalOptions.MultipleTVA Then
            rbTVAMultiples.Checked = True
        Else
            rbTVAUnique.Checked = True
        End If
        ' The first VAT row holds a percentage, so 20 is shown as 0.2.
        tbTxTva.Value = CDbl(dvTVA(0)("TVA")) / 100
        ' A value of -1 marks the miscellaneous rate as unset, and it then copies the main rate.
        ' Any other value is used as stored, without the division by 100.
        If gGlobalOptions.TVADivers = -1 Then
            tbTxTvaDivers.Value = CDbl(dvTVA(0)("TVA")) / 100
        Else
            tbTxTvaDivers.Value = gGlobalOptions.TVADivers
        End If
        '2020-11-03 EBAZ-141
        If CDbl(dvTVA(2)("TVA")) = 1 AndAlso CDbl(dvTVA(3)("TVA")) = 2 AndAlso CDbl(dvTVA(4)("TVA")) = 3 Then
            dvTVA(2)("TVA") = 3
            dvTVA(4)("TVA") = 1
        End If

        'Caisses
        hTranscoDAccess = New Hashtable
        ' The filter keeps only discount types with an id above zero.
        dvTypeRemise.RowFilter = "id > 0"

        'retrait de la colonne Caisse Active de la grille d'options
        fgCaisseOpt.Cols(1).Visible = False
        '25-03-03 Clone caisse 
        fgCaisseOpt.Rows(1).Visible = False

        ' One column is added per shop that has an open poste. Distinct collapses shops with
        ' several postes, and the order follows the company name.
        For Each lMag In (From p In db.Postes
                        Join m In db.FournMags On p.idMag Equals m.id
                        Where p.isClosed = False
                        Order By m.raison_sociale
                        Select id = m.id, initiales = m.initiales, raison_sociale = m.raison_sociale).Distinct.ToList()
            ' Column 0 holds the right label and column 1 the hidden right key, so the shop
            ' columns start at index 2.
            c = fgCaisseOpt.Cols.Add
            If String.IsNullOrEmpty(lMag.initiales) Then
                c.Caption = "??"
            Else
                c.Caption = lMag.initiales
            End If
            ' The shop id stored in UserData is what HasRight receives below, while ttips maps the
            ' column index to the full company name.
            c.UserData = lMag.id
            c.DataType = GetType(Boolean)
            c.ImageAlign = IA.CenterCenter
            ttips.Add(c.Index, lMag.raison_sociale)
        Next
        cCaisseAdminOptMgr.GetCaisseRightStrings(hTranscoDAccess)
        ' The keys are the rights and the values their labels. Sorting on column 0 then orders the
        ' rows by label.
        For Each la In hTranscoDAccess.Keys
            Dim r As C1.Win.C1FlexGrid.Row
            r = fgCaisseOpt.Rows.Add
            r(1) = la
            r(0) = hTranscoDAccess(la)
        Next
        fgCaisseOpt.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, 0)
        fgCaisseOpt.AutoSizeCols()
        ' The loop runs after the sort and reads each row's key from column 1, so the sort cannot
        ' mismatch a key and its cells. Row 0 is the header.
        For li As Integer = 1 To fgCaisseOpt.Rows.Count - 1
            For lj As Integer = 2 To fgCaisseOpt.Cols.Count - 1
                fgCaisseOpt(li, lj) = caisseOpt.HasRight(fgCaisseOpt.Cols(lj).UserData, fgCaisseOpt(li, 1))
            Next
        Next

        '[PARAM_NONNEG] 22/12/2015 gestion des quantités BLC 
        chkAutoriserLesQuantitesNegativesSurSaisieDeLivraisonDeCommande.Checked = gGlobalOptions.AutoriserQttNegSurBLC
        'Postes
        hTranscoPAccess = New Hashtable
        '25-03-03 Clone poste 
        fgPosteOpt.Cols(1).Visible = False
        fgPosteOpt.Rows(1).Visible = False

        ' Postes without a shop get one column each, captioned by description, with the poste id
        ' in UserData.
        For Each m In (From p In db.Postes
                        Where p.idMag Is Nothing
                        Order By p.description
                         Select description = p.description, id = p.id).ToList()
            c = fgPosteOpt.Cols.Add
            c.UserData = m.id
            c.Caption = m.description
            c.DataType = GetType(Boolean)
            c.ImageAlign = IA.CenterCenter

        Next
        ' These rows are built like the caisse grid: the key goes in column 1, the label in column
        ' 0, and the checks come from posteOpt.
        cDetailAdminOptMgr.GetPosteRightStrings(hTranscoPAccess)
        For Each la In hTranscoPAccess.Keys
            Dim r As C1.Win.C1FlexGrid.Row
            r = fgPosteOpt.Rows.Add
            r(1) = la
            r(0) = hTranscoPAccess(la)
        Next
        fgPosteOpt.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, 0)
        fgPosteOpt.AutoSizeCols()
        For li As Integer = 1 To fgPosteOpt.Rows.Count - 1
            For lj As Integer = 2 To fgPosteOpt.Cols.Count - 1
                fgPosteOpt(li, lj) = posteOpt.HasRight(fgPosteOpt.Cols(lj).UserData, fgPosteOpt(li, 1))
            Next
        Next

        ' The box stays disabled unless the database is on Azure, the Azure assembly loads as a
        ' real manager and the company container exists.
        chkImagesOnAzure.Enabled = False
        If gDBConfigMgr.AzureDB Then
            Dim lMgrAzure = AzureLoader.LoadAzureAssembly()

            ' A dummy manager means the Azure features could not load. The message is shown and
            ' the box stays disabled.
            If lMgrAzure.IsDummy Then
                SyvozaMessage.Show(
                                  "Les fonctionnalités Azure ne peuvent pas être chargées.",
                                  "Version de Windows non supportée",
                                  "Erreur Azure")

            Else
                If lMgrAzure.ContainerExists(slTools.defs.gCompanyCode) Then
                    chkImagesOnAzure.Checked = gGlobalOptions.ImagesOnAzure
                    chkImagesOnAzure.Enabled = True
                End If

            End If
        End If
        tbImageDir.Text = defs.adminOpt.imageDirectory
        tbServerName.Text = gGlobalOptions.ServerName
        ' The PR tables are filled at indexes 1 to 5, leaving index 0 unset. This block uses the
        ' CanUsePR value held before the license assignment further down.
        If gGlobalOptions.CanUsePR Then
            PRCheckTable(1) = chkPR1
            PRTextTable(1) = tbPR1
            PRCheckTable(2) = chkPR2
            PRTextTable(2) = tbPR2
            PRCheckTable(3) = chkPR3
            PRTextTable(3) = tbPR3
            PRCheckTable(4) = chkPR4
            PRTextTable(4) = tbPR4
            PRCheckTable(5) = chkPR5
            PRTextTable(5) = tbPR5
            For index As Integer = 1 To 5
                PRCheckTable(index).Checked = gPrixReventeMgr.FormuleRevente(index).IsUsed
                PRTextTable(index).Text = gPrixReventeMgr.FormuleRevente(index).ReadableFormule(False)
            Next
            cbDepot.DisplayMember = "raison_sociale"
            cbDepot.ValueMember = "id"
            cbDepot.DataSource = gMagSelector.ElemList
            ' A stored depot id of 0 selects the first shop. An empty list leaves no selection.
            If gMagSelector.ElemList.Count <> 0 Then
                If gGlobalOptions.IdDepot <> 0 Then
                    cbDepot.SelectedValue = gGlobalOptions.IdDepot
                Else
                    cbDepot.SelectedIndex = 0
                End If
            End If
            chkTransporteur.Checked = gGlobalOptions.UseTransporteur
            '2018-09-06 Transporteur
            chkNumClientAuto.Checked = gGlobalOptions.AutoNumClient
            chkGCHideMontantHTBL.Checked = gGlobalOptions.GCHideMontantHTBL

            '2006 03 24
            'Récupéraiton de la valeur actuelle de numClient
            Using dbC As New dcAdminDataContext(gDBConfigMgr.cxString)

                Dim vNumClient As Integer
                ' The customer numbering counter lives in NumBons under the NumClient type.
                Dim numClientBon = (From x In dbC.NumBons
                    Where x.type = CInt(TypeNumerotationBon.NumClient)).FirstOrDefault

                ' If the counter row is missing, it is created with number 0 and submitted at
                ' once, so opening the dialog can write to the database.
                If numClientBon Is Nothing Then
                    vNumClient = 0
                    numClientBon = New NumBons() _
                                                With {.type = CInt(TypeNumerotationBon.NumClient),
                                                      .idDest = 0,
                                                      .idSrc = 0,
                                                      .numero = 0
                                                }

                    dbC.NumBons.InsertOnSubmit(numClientBon)
                    dbC.SubmitChanges()
                Else
                    vNumClient = numClientBon.numero
                End If
                tbNumClient.Value = vNumClient
            End Using

        Else
            ' Without resale pricing, the resale tab is hidden.
            dtpRevente.TabVisible = False
        End If
        '2015-06-11
        If gDBConfigMgr.AzureDB Then
            ' The machine ID becomes editable only on an Azure database and for a user with the
            ' DBAdmin level.
            If gAccessRights.HasLevel(AccessLevel.DBAdmin) Then
                tbMachineID.ReadOnly = False
            End If
        End If
        tbMachineID.Text = licenseMgr.MachineID
        tbLicense.Text = adminOpt.licenseString
        gGlobalOptions.CanUsePR = licenseMgr.CanUsePR
        lblLicInfo.Text = licenseMgr.GetLicenseDesc

        ' Registry settings are stored per database under "DB" plus the database name. A missing
        ' value returns an empty string unless a default is given.
        tbIPhoneKey.Text = GetSetting("Syvoza", "DB" & gDBConfigMgr.database, "iPhoneCode")
        tbWebKey.Text = GetSetting("Syvoza", "DB" & gDBConfigMgr.database, "WebCode")

        ' When the FTP setting is missing it defaults to "true", so the Syvoza FTP choice is
        ' ticked.
        If GetSetting("Syvoza", "DB" & gDBConfigMgr.database, "FTPDefaultValues", "true") Then
            rbFTPSyvoza.Checked = True
        Else
            rbFTPPerso.Checked = True
        End If
        tbFTPServer.Text = GetSetting("Syvoza", "DB" & gDBConfigMgr.database, "FTPServer")
        ' The port defaults to 21 when no value is stored.
        tbFTPPort.Text = GetSetting("Syvoza", "DB" & gDBConfigMgr.database, "FTPPort", "21")
        tbFTPDirectory.Text = GetSetting("Syvoza", "DB" & gDBConfigMgr.database, "FTPDirectory")
        tbFTPUser.Text = GetSetting("Syvoza", "DB" & gDBConfigMgr.database, "FTPUser")
        tbFTPPass.Text = GetSetting("Syvoza", "DB" & gDBConfigMgr.database, "FTPPass")

        ' The FTP group is shown only when the stored web key equals the code the license manager
        ' derives for this database.
        If tbWebKey.Text <> licenseMgr.GetWebCode(gDBConfigMgr.database) Then
            gbFTPSite.Visible = False
        End If

        ' Both hashtables were used only to build the grid rows.
        hTranscoPAccess = Nothing
        hTranscoDAccess = Nothing
        ' The dialog opens on the general tab, whatever tab was selected in the designer.
        dtOptions.SelectedTab = dtpGeneral
    End Sub

#End Region

End Class
