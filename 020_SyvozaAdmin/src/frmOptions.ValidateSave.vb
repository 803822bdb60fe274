' Validates and saves the options dialog, and handles the actions that edit its lists and grids.
' ValidateData checks the VAT rates, the contact mail and the discount control, and returns False
' at the first error after showing a message. SaveData copies every control into gGlobalOptions
' and the other option stores, writes registry settings, and calls gGlobalOptions.Save last. The
' F8 handler and ValidateLicense both call SaveData. The add and remove helpers change rows, list
' items or resale formulas in memory, and those changes persist only when SaveData runs; a Cancel
' close reloads the resale formulas.
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slConnect.defs
Imports Syvoza.slConfigMgr

Partial Public Class frmOptions

    Inherits slBase.frmBaseDlg

  ''' <summary>
  ''' Returns False at the first failed check and shows its message, so the caller saves nothing.
  ''' </summary>
  Private Function ValidateData() As Boolean
    Dim i As Integer

    If rbTVAUnique.Checked Then
      ' In single-rate mode only grid cell (1,1) is set, from the text box scaled by 100, so 0.2
      ' becomes 20. The per-row checks below are skipped.
      fgTVA(1, 1) = CDbl(tbTxTva.Value) * 100
    Else
      ' Each rate must lie strictly between 0 and 100, so 0 and 100 are both rejected.
      For i = 0 To dvTVA.Count - 1
        If CDbl(dvTVA(i)("TVA")) <= 0 Then
          slTools.SyvozaMessage.Show(My.Resources.ErrorLes5TauxDeTVADoiventEtreEntresEtComprisEntre0Et100Meme, My.Resources.TitleErreurDeSaisieDeTVA)
          Return False
        ElseIf CDbl(dvTVA(i)("TVA")) >= 100 Then
          slTools.SyvozaMessage.Show(My.Resources.ErrorLes5TauxDeTVADoiventEtreEntresEtComprisEntre0Et100, My.Resources.TitleErreurDeSaisieDeTVA)
          Return False
        End If
      Next

      ' Compares rows 0–3 with the next row, so dvTVA must hold at least five rows. The rates must
      ' strictly decrease: 20, 10, 5.5, 2.1, 1.05 passes, but 20, 10, 10 fails at i = 1.
      For i = 0 To 3
        If CDbl(dvTVA(i)("TVA")) <= CDbl(dvTVA(i + 1)("TVA")) Then
          slTools.SyvozaMessage.Show("Les taux de TVA doivent être saisis en ordre décroissant", My.Resources.TitleErreurDeSaisieDeTVA)
          Return False
        End If
      Next
    End If

    ' A non-zero Length converts to True, so an empty mail box skips the check.
    If tbMail.Text.Length Then
      If Not slTools.cTools.IsEmail(tbMail.Text) Then
        slTools.SyvozaMessage.Show("L'adresse mail de contact est invalide", "Erreur de saisie")
        Return False
      End If
    End If

    If Not UcMaxRemise1.isValid Then
      slTools.SyvozaMessage.Show("Le montant de la remise 2 doit être supérieur ou égal au montant de la remise 1", "Erreur de saisie")
      Return False
    End If

    Return True
  End Function

  Private Sub SaveData()
    ' Field order matters only where one value depends on another. gGlobalOptions.Save runs at the
    ' very end, after every assignment.
    gGlobalOptions.UseLongueur = chkUseLong.Checked
    gGlobalOptions.UseEANFourn = chkUseEAN.Checked
    gGlobalOptions.IdEAN = tbIdCodeEAN.Value
    gGlobalOptions.PrefixNumBon = chkPrefixNumBon.Checked
    gGlobalOptions.AutoNumBC = chkAutoNumBC.Checked
    gGlobalOptions.FreeEanCode = chkFreeEANCode.Checked
    gGlobalOptions.RetroViaCentral = chkRetroViaCentral.Checked

    cAdminTools.UpdateContact(tbCompany.Text, tbMail.Text)
    cMiscOpt.SetOption(cMiscOpt.MiscOpt.CloseDate, CDate(deDateCloture.Value).ToString("dd/MM"))

    If rbPALibre.Checked Then
      gGlobalOptions.ModePAArt = modeModifArticlePA.libre
    Else
      gGlobalOptions.ModePAArt = modeModifArticlePA.config
    End If
    ' An empty logo file name forces LogoPosition to -1 before it is stored.
    If String.IsNullOrEmpty(ucLogoFileSelector.FileName) Then LogoPosition = -1
    gGlobalOptions.ChangeLogoFile(ucLogoFileSelector.FileName)
    gGlobalOptions.LogoPosition = LogoPosition


    ' Resale settings, the depot and client numbering are written only when the resale feature is
    ' allowed and its tab is visible. Otherwise their stored values stay unchanged.
    If gGlobalOptions.CanUsePR AndAlso dtpRevente.TabVisible Then
      ' PRCheckTable and FormuleRevente are indexed 1 to 5, not 0 to 4.
      For i As Integer = 1 To 5
        gPrixReventeMgr.FormuleRevente(i).IsUsed = PRCheckTable(i).Checked
      Next
      gPrixReventeMgr.Save()

      gGlobalOptions.IdDepot = cbDepot.SelectedValue
      gGlobalOptions.AutoNumClient = chkNumClientAuto.Checked
      gGlobalOptions.GCHideMontantHTBL = chkGCHideMontantHTBL.Checked

      ' set l'opt numClient
      Using dc As New dcAdminDataContext(gDBConfigMgr.cxString)
        ' Stores the value of tbNumClient as the NumClient numbering value. The data context is
        ' disposed right after the call.
        dc.SetNumBon(CInt(TypeNumerotationBon.NumClient), 0, 0, CInt(tbNumClient.Value))
      End Using
    End If

    gGlobalOptions.ShowFourn = chkShowFourn.Checked

    gGlobalOptions.UseFidel = chkUseFidel.Checked
    gGlobalOptions.FormuleFidel = UcFormuleFidel1.GetFormule()

    gGlobalOptions.OptMaxRemise = UcMaxRemise1.Formule

    gGlobalOptions.ShareFidelInMags = chkShareFidelMag.Checked
    gGlobalOptions.FidelExcludedMags = FidelExcludedMagIds

    gGlobalOptions.AvoirGlobal = chkAvoirGlobal.Checked

    gGlobalOptions.DecimalQtt = chkDecimalQtt.Checked
    gGlobalOptions.AcompteGlobal = chkAcompteGlobal.Checked

    gGlobalOptions.SaisieCodeVendeur = chkCodeVendeur.Checked

    gGlobalOptions.ArrondiRemise = cbArrondi.SelectedIndex

    gGlobalOptions.AutoValidationStatsVente = chkValidStatOnCloture.Checked

    gGlobalOptions.BloquerVendeurDivers = chkBlockDivers.Checked

    gGlobalOptions.AfficheCAPrecDansObj = chkCaisseShowNMoinsUn.Checked

    gGlobalOptions.DisplayWebMessages = chkDisplayWebMessages.Checked
    gGlobalOptions.UseEANCarteCadeau = chkUseEANCarteCadeau.Checked
    gGlobalOptions.IdEANCarteCadeau = tbIdEANCarteCadeau.Text.Trim()
    gGlobalOptions.mailInventInstantane = tbMailInventInst.Text.Trim()
    gGlobalOptions.mailTicketSubject = tbMailTicketSubject.Text.Trim()
    gGlobalOptions.mailTicketMessage = tbMailTicketMessage.Text.Trim()

    ' Both lists are joined with the "|" separator. The same builder is reused, and Clean is
    ' called between the two uses.
    Dim cs As New slTools.cStringSeparator("|")
    For i As Integer = 0 To lstCreditCard.Items.Count - 1
      cs.AddElement(lstCreditCard.Items(i))
    Next
    gGlobalOptions.CardList = cs.Build
    cs.Clean()
    For i As Integer = 0 To lstTauxFidelFixes.Items.Count - 1
      cs.AddElement(lstTauxFidelFixes.Items(i))
    Next
    gGlobalOptions.TauxFidelFixes = cs.Build
    gGlobalOptions.FidelForceAdr = chkFidelForceAdress.Checked
    gGlobalOptions.FidelForceMobile = chkFidelForceMobile.Checked
    gGlobalOptions.FidelForceMail = chkFidelForceEmail.Checked
    gGlobalOptions.FidelForceMailOrMobile = chkFidelForceEmailOrMobile.Checked
    gGlobalOptions.FidelSkipRemise = chkFidelSkipRemise.Checked
    gGlobalOptions.FidelUniqueMail = chkFidelUniqueMail.Checked
    gGlobalOptions.FidelUniqueMobile = chkFidelUniqueMobile.Checked
    gGlobalOptions.FidelUniqueMobileSiMailVide = chkFidelUniqueMobileSiMailVide.Checked

    ' Three-way choice: the Autorise button, then the Interdit button, and any other state falls
    ' back to OnlySiDonnee.
    If rbRenduBonAchatAutorise.Checked Then
      gGlobalOptions.RenduSurBonAchat = RenduBonAchat.Autorise
    ElseIf rbRenduBonAchatInterdit.Checked Then
      gGlobalOptions.RenduSurBonAchat = RenduBonAchat.Interdit
    Else
      gGlobalOptions.RenduSurBonAchat = RenduBonAchat.OnlySiDonnee
    End If
    gGlobalOptions.FormatInventaire = UcFormatInventaire1.Data
    gGlobalOptions.BlockRemiseOnCrit = cbCritRemise.SelectedValue
    gGlobalOptions.BlockArticleOnCrit = cbCritVente.SelectedValue
    gGlobalOptions.BlockFidelOnCrit = cbCritBloqFidel.SelectedValue
    gGlobalOptions.UseTransporteur = chkTransporteur.Checked
    gGlobalOptions.MessageSolde = tbMessageSolde.Text
    gGlobalOptions.AllowSoldesPrivees = chkAllowSoldesPrivees.Checked
    gGlobalOptions.MultipleTVA = rbTVAMultiples.Checked
    gGlobalOptions.TVADivers = tbTxTvaDivers.Value
    gGlobalOptions.NbrMoisValiditeCarteCadeau = tbMoisValiditeCartesCadeau.Value
    gGlobalOptions.NbrMoisValiditeAvoir = tbMoisValiditeAvoirs.Value
    DSOptions.Update()

    gGlobalOptions.AutoriserQttNegSurBLC = chkAutoriserLesQuantitesNegativesSurSaisieDeLivraisonDeCommande.Checked

    ' Row 0 and columns 0–1 are skipped. Each right is set from the column's UserData, the row's
    ' column-1 value and the cell value, and is saved once after the loop. The cash-register grid
    ' below works the same way.
    For i As Integer = 1 To fgPosteOpt.Rows.Count - 1
      For j As Integer = 2 To fgPosteOpt.Cols.Count - 1
        posteOpt.SetRight(fgPosteOpt.Cols(j).UserData, fgPosteOpt(i, 1), fgPosteOpt(i, j))
      Next
    Next
    posteOpt.Save()
    For i As Integer = 1 To fgCaisseOpt.Rows.Count - 1
      For j As Integer = 2 To fgCaisseOpt.Cols.Count - 1
        caisseOpt.SetRight(fgCaisseOpt.Cols(j).UserData, fgCaisseOpt(i, 1), fgCaisseOpt(i, j))
      Next
    Next
    caisseOpt.Save()

    ' Runs only when the directory changed. If the directory cannot be created, a message is
    ' shown, but the new path is still stored.
    If adminOpt.imageDirectory <> tbImageDir.Text Then
      If Not IO.Directory.Exists(tbImageDir.Text) Then
        Try
          IO.Directory.CreateDirectory(tbImageDir.Text)
        Catch ex As Exception
          slTools.SyvozaMessage.Show(My.Resources.ErrorLeRepertoireDesImagesEstInvalideVousNePourrezPasAcceder, My.Resources.TxtErreur, , MessageBoxIcon.Error)
        End Try
      End If
      adminOpt.imageDirectory = tbImageDir.Text
      SaveSetting("Syvoza", "DB" & gDBConfigMgr.database, "ImageDirectory", tbImageDir.Text)
      ' The restart notice is shown only when the Azure images option is unchecked.
      If chkImagesOnAzure.Checked = False Then
        slTools.SyvozaMessage.Show(My.Resources.TxtRedemarrezLApplicationDalroNexPourTenirCompteDe, My.Resources.TxtAttention2, , MessageBoxIcon.Information)
      End If
    End If

    gGlobalOptions.ImagesOnAzure = chkImagesOnAzure.Checked
    ' Like the other SaveSetting calls, this writes to the per-user VB settings store, under a
    ' section named after the current database.
    SaveSetting("Syvoza", "DB" & gDBConfigMgr.database, "ImagesOnAzure", chkImagesOnAzure.Checked.ToString)

    ConfigurationManager.Write("AdminConfig", adminOpt)

    ' on verifie si une clé a été entrée
    Dim iPhoneCode As String = licenseMgr.GetiPhoneCode(gDBConfigMgr.database)
    ' An empty key box leaves the stored code as it is. A key that does not match the licence
    ' manager's code clears the stored code in both stores.
    If tbIPhoneKey.Text.Length Then
      If tbIPhoneKey.Text = iPhoneCode Then
        SaveSetting("Syvoza", "DB" & gDBConfigMgr.database, "iPhoneCode", tbIPhoneKey.Text)
        cMiscOpt.SetOption("iPhoneCode", tbIPhoneKey.Text)
      Else
        SaveSetting("Syvoza", "DB" & gDBConfigMgr.database, "iPhoneCode", "")
        cMiscOpt.SetOption("iPhoneCode", "")
      End If
    End If
    ' FTP settings are saved only together with a web key that matches. A wrong key clears WebCode
    ' and leaves the FTP values untouched.
    If tbWebKey.Text.Length Then
      If tbWebKey.Text = licenseMgr.GetWebCode(gDBConfigMgr.database) Then
        SaveSetting("Syvoza", "DB" & gDBConfigMgr.database, "WebCode", tbWebKey.Text)
        cMiscOpt.SetOption("WebCode", tbWebKey.Text)

        If rbFTPSyvoza.Checked Then
          SaveSetting("Syvoza", "DB" & gDBConfigMgr.database, "FTPDefaultValues", "True")
        Else
          SaveSetting("Syvoza", "DB" & gDBConfigMgr.database, "FTPDefaultValues", "False")
        End If
        SaveSetting("Syvoza", "DB" & gDBConfigMgr.database, "FTPServer", tbFTPServer.Text)
        SaveSetting("Syvoza", "DB" & gDBConfigMgr.database, "FTPPort", tbFTPPort.Text)
        SaveSetting("Syvoza", "DB" & gDBConfigMgr.database, "FTPDirectory", tbFTPDirectory.Text)
        SaveSetting("Syvoza", "DB" & gDBConfigMgr.database, "FTPUser", tbFTPUser.Text)
        SaveSetting("Syvoza", "DB" & gDBConfigMgr.database, "FTPPass", tbFTPPass.Text)
      Else
        SaveSetting("Syvoza", "DB" & gDBConfigMgr.database, "WebCode", "")
        cMiscOpt.SetOption("WebCode", "")
      End If
    End If

    gGlobalOptions.Save()
  End Sub

  Private Sub ValidateLicense()
    ' The machine ID is passed only for an Azure database; otherwise an empty string is passed. On
    ' failure only the status label changes.
    If licenseMgr.ChangeLicense(tbLicense.Text.Trim, IIf(gDBConfigMgr.AzureDB, tbMachineID.Text, "")) Then
      Dim mustRestart As Boolean = False

      ' A restart is needed when the new licence changes resale permission. The old value must
      ' therefore be compared before it is overwritten.
      If gGlobalOptions.CanUsePR <> licenseMgr.CanUsePR Then mustRestart = True

      gGlobalOptions.CanUsePR = licenseMgr.CanUsePR
      lblLicInfo.Text = licenseMgr.GetLicenseDesc

      ConfigurationManager.Write("AdminConfig", adminOpt)

      ' Saves the whole form before the licence details are written to the misc options.
      SaveData()

      cMiscOpt.SetOption("licMachineId", tbMachineID.Text)
      cMiscOpt.SetOption("license", tbLicense.Text)
      cMiscOpt.SetOption("licMaxCaisses", licenseMgr.MaxCaisse.ToString)
      cMiscOpt.SetOption("licMaxDetail", licenseMgr.MaxDetail.ToString)
      cMiscOpt.SetOption("licRevente", licenseMgr.CanUsePR.ToString)
      cMiscOpt.SetOption("licDemo", licenseMgr.IsDemo.ToString)
      cMiscOpt.SetOption("companyCode", licenseMgr.GetiPhoneCode(gDBConfigMgr.database))

      If mustRestart Then
        slTools.SyvozaMessage.Show(My.Resources.TxtLeChangementDeLicenceNecessiteUnRedemarrageDeLApplication, My.Resources.TitleSyvozaAdministration, , MessageBoxIcon.Information)
        ' Exits after the message, so the next start sees the new resale permission.
        Application.Exit()
      End If
    Else
      lblLicInfo.Text = My.Resources.ErrorLaLicenceEntreeEstIncorrecteVeuillezLaSaisirANouveau
    End If
  End Sub

  Private Sub AddDevise()
    Dim errMsg As String = ""
    Dim s As String
    Using frm As New slTools.frmEnterName
      frm.MaxSize = 25
      frm.SetDescription(My.Resources.TxtEntrezLaDevise)

      ' The name dialog reopens with an error text while the name duplicates a currency in column
      ' 1 of fgDevises. Cancel ends the loop without adding anything.
      Do While frm.ShowDialog(My.Resources.TitleNomDeLaDevise, errMsg) = Windows.Forms.DialogResult.OK
        s = frm.Result
        If fgDevises.FindRow(s, 1, 0, False, True, False) < 0 Then
          Dim nFrm As New slTools.frmEnterNumber
          If nFrm.ShowDialog(My.Resources.TxtEntrezLeTauxDeConversionPour1Uro, 3, 0) = Windows.Forms.DialogResult.OK Then
            Dim row As C1.Data.C1DataRow
            row = dvDevise.AddNew
            row("nom") = s
            row("taux") = nFrm.Result
            row.EndEdit()
          End If
          nFrm.Dispose()
          nFrm = Nothing
          ' Exits after the first unique name whether or not a rate was entered. A cancelled rate
          ' adds no row.
          Exit Sub
        Else
          errMsg = My.Resources.ErrorCeNomExisteDeja
        End If
      Loop
    End Using
  End Sub

  Private Sub AddRemise()
    Dim errMsg As String = ""
    ' Static, so the value lasts across calls. It is computed once from the highest id: with ids
    ' 1, 4 and 7 the next row gets 8 and the one after gets 9. An empty table keeps it at 0, so
    ' the first id is 1.
    Static maxID As Integer = 0
    Dim i As Integer
    If maxID = 0 Then
      For i = 0 To dvTypeRemise.Count - 1
        maxID = Math.Max(maxID, CInt(dvTypeRemise(i)("id")))
      Next i
    End If
    Using frm As New slTools.frmEnterName
      frm.MaxSize = 30
      frm.SetDescription(My.Resources.TxtEntrezLeMessage)
      Dim s As String
      Do While frm.ShowDialog(My.Resources.TitleMessageDeRemise, errMsg) = Windows.Forms.DialogResult.OK
        s = frm.Result.Trim
        ' Reserved messages are matched in lower case after trimming. Duplicates are searched in
        ' column 1 of fgRemise.
        If reservedMessages.Contains(s.ToLower) Then
          errMsg = My.Resources.ErrorMessageReserve
        ElseIf fgRemise.FindRow(s, 1, 1, False, True, False) < 0 Then
          Dim row As C1.Data.C1DataRow
          row = dvTypeRemise.AddNew
          row("id") = maxID + 1
          row("nom") = s
          row("visible") = 1

          row.EndEdit()
          maxID = maxID + 1
          Exit Sub
        Else
          errMsg = My.Resources.ErrorCeMessageExisteDeja
        End If
      Loop
    End Using
  End Sub

  Private Sub AddCreditCard()
    Dim s As String = slTools.cTools.GetInput(My.Resources.TitleNouvelleCarteDeCredit, 15)
    ' Nothing means the input was cancelled. Duplicates are rejected by exact text match.
    If s IsNot Nothing Then
      If lstCreditCard.FindStringExact(s) < 0 Then
        lstCreditCard.Items.Add(s)
      Else
        slTools.SyvozaMessage.Show(My.Resources.ErrorCeNomExisteDeja, My.Resources.TxtAttention2)
      End If
    End If
  End Sub

  Private Sub RemoveCreditCard()
    ' Removes the item whose text equals the list's current Text.
    If lstCreditCard.Text IsNot Nothing Then
      lstCreditCard.Items.Remove(lstCreditCard.Text)
    End If
  End Sub

  Private Sub AddTauxFidel()
    Dim t As Double
    If slTools.cTools.EnterPercent("Entrez le nouveau taux", t) Then
      ' The "p" format multiplies by 100 and follows the current culture, so 0.05 shows as 5.00 %
      ' or 5.00%. Duplicates are detected on that formatted text.
      Dim s As String = t.ToString("p")
      If lstTauxFidelFixes.FindStringExact(s) < 0 Then
        lstTauxFidelFixes.Items.Add(s)
      Else
        slTools.SyvozaMessage.Show("Ce taux existe déjà!", My.Resources.TxtAttention2)
      End If
    End If
  End Sub

  Private Sub RemoveTauxFidel()
    If lstTauxFidelFixes.Text IsNot Nothing Then
      lstTauxFidelFixes.Items.Remove(lstTauxFidelFixes.Text)
    End If
  End Sub

  Private Sub ChangePRFormula(ByVal num As Integer)
    Using frm As New frmPVRevente
      ' Changes the formula in gPrixReventeMgr directly. The change is saved only by SaveData, and
      ' a Cancel close reloads it away.
      If frm.ShowDialog(num, gPrixReventeMgr.FormuleRevente(num).Formule) = DialogResult.OK Then
        gPrixReventeMgr.FormuleRevente(num).SetValues(True, frm.Formule)
        PRTextTable(num).Text = gPrixReventeMgr.FormuleRevente(num).ReadableFormule(False)
      End If
    End Using
  End Sub

  Private Sub frmOptions_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    ' F8 works as OK only when the OK button is usable. Moving focus to the button first makes the
    ' edited control lose focus before its value is read.
    If e.KeyCode = Keys.F8 AndAlso btOK.Enabled AndAlso btOK.Visible Then
      Me.ActiveControl = btOK
      If ValidateData() Then
        SaveData()
        Me.DialogResult = DialogResult.OK
      End If
    End If
  End Sub

  Private Sub frmOptions_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
    ' On Cancel, reloads the resale formulas so that edits made by ChangePRFormula are discarded.
    If Me.DialogResult = DialogResult.Cancel And gGlobalOptions.CanUsePR Then
      gPrixReventeMgr.LoadData()
    End If
  End Sub

  Private Sub fgCaisseOpt_MouseEnterCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgCaisseOpt.MouseEnterCell
    Dim col As Integer = fgCaisseOpt.MouseCol
    ' Header cells from column 2 onward show that column's tip from ttips. Column 0 shows the
    ' double-click hint, and every other cell clears the tip, as does leaving a cell.
    If fgCaisseOpt.MouseRow = 0 AndAlso col >= 2 Then
      tTip.SetToolTip(fgCaisseOpt, ttips(col))
    ElseIf col = 0 Then
      tTip.SetToolTip(fgCaisseOpt, My.Resources.TxtDoubleClickPourChangerTouteLaLigne)
    Else
      tTip.SetToolTip(fgCaisseOpt, "")
    End If
  End Sub

  Private Sub fgCaisseOpt_MouseLeaveCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgCaisseOpt.MouseLeaveCell
    tTip.SetToolTip(fgCaisseOpt, "")
  End Sub

End Class
