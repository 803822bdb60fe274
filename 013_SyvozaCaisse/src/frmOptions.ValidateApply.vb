' Validates the options dialog and saves its settings when OK or F8 is pressed, and also holds the
' handlers that edit ticket and invoice formats, test printing and the display, and enable
' controls. ValidateForm follows one of two paths: when the initialisation tab is visible it only
' reassigns this machine's workstation ("poste"); otherwise it checks the port, FTP and payment
' terminal inputs and then saves them. ApplyTicketOpt and ApplyDisplayOpt copy control values into
' the shared global managers, which are saved afterwards. Both paths end by saving caisseOptMgr,
' checking the configuration and backing it up, and then closing the dialog or the whole
' application.
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slCommun
Imports Syvoza.slConfigMgr
Imports Syvoza.slBase
Imports Syvoza.slCaisse

Partial Public Class frmOptions
    Inherits Syvoza.slBase.frmBaseDlg

#Region "Validate Form"

    ''' <summary>
    ''' Each failed check sets DialogResult to None and exits, so a modal dialog stays open for
    ''' correction. In the init-tab branch only the workstation assignment is applied, and none of
    ''' the other tabs' settings are written.
    ''' </summary>
    Private Sub ValidateForm()
        If dtpInit.TabVisible Then
            ' The id is read before the view is re-sorted and put back on the next line, so the
            ' user's choice survives any reordering of the bound view.
            Dim posteId As Integer = CInt(cbPoste.SelectedValue)

            ' DataView.Find needs the view sorted on the searched column. It returns -1 for an
            ' unknown id, and indexing with -1 throws.
            dvPoste.Sort = "id"
            cbPoste.SelectedValue = posteId
            ' A workstation already marked assigned to another machine can be taken over only in
            ' master mode after a Yes answer. Outside master mode the choice is refused.
            ' Reselecting this machine's own workstation skips the check.
            If CBool(dvPoste(dvPoste.Find(posteId))("assigned")) AndAlso
                 posteId <> caisseOptMgr.PosteId Then
                If gMasterMode Then
                    If SyvozaMessage.Show(My.Resources.ErrorCePosteDeTravailEstDejaAssigneAUneAutreMachine, My.Resources.TxtConfirmezLAttribution, My.Resources.TitleAttention, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) =
                        Windows.Forms.DialogResult.No Then
                        Me.DialogResult = Windows.Forms.DialogResult.None
                        Exit Sub
                    End If
                Else
                    SyvozaMessage.Show(My.Resources.ErrorCePosteDeTravailEstDejaAssigneAUneAutreMachine, My.Resources.TxtSelectionnezUnAutrePoste, My.Resources.TitleErreurDeSelection)
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    Exit Sub
                End If
            End If
            ' This runs only when the selection differs from the current one. PosteId 0 means
            ' nothing was assigned, so there is nothing to release. A failure to release the old
            ' row (for example, an id that is no longer in the view) is ignored so that the new
            ' assignment still goes through.
            If caisseOptMgr.PosteId <> posteId Then
                If caisseOptMgr.PosteId <> 0 Then
                    Try
                        dvPoste(dvPoste.Find(caisseOptMgr.PosteId))("assigned") = False
                    Catch ex As Exception

                    End Try
                End If
                caisseOptMgr.PosteId = posteId
                dvPoste(dvPoste.Find(posteId))("assigned") = True
                ' Commits the pending row edit before DSPoste.Update writes the changes, so the
                ' new assigned flags are included.
                Me.BindingContext(dvPoste).EndCurrentEdit()
                DSPoste.Update()
                ' A workstation change requires a restart, which is handled at the end of this
                ' method.
                mustReboot = True
            End If
        Else
            ' The checks run in this order: ticket printer port, then FTP fields only while the
            ' FTP group is visible, then the IP payment terminal. The first failure stops the
            ' save.
            If Not ucTicketPrintPort.CheckPort() Then
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If
            If gbCompteurFTP.Visible Then
                If Not CheckFTPParameters() Then
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    Exit Sub
                End If
            End If
            If Not UcIPTPEOpt.IsValid() Then
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If
            ' The inventory format is written to the workstation only when it differs from the
            ' global value. When the two are equal, the workstation's existing value is left
            ' unchanged.
            If gGlobalOptions.FormatInventaire <> UcFormatInventaire1.Data Then
                MyPoste.FormatInventaire = UcFormatInventaire1.Data
            End If
            MyPoste.DispPrintPrev = chkPrintPreview.Checked
            MyPoste.UsePreformatedPaper = chkUsePreformatedPaper.Checked
            MyPoste.PrintRetroTicket = chkPrintRetroTicket.Checked
            MyPoste.AutoPrintMessage = chkAutoPrintMessage.Checked
            MyPoste.AutoPrintMessageA4 = rbAutoPrintMessageA4.Checked
            MyPoste.ShowAssistVente = chkVenteAssist.Checked
            MyPoste.AssistVenteLarge = chkVenteAssistLarge.Checked
            MyPoste.AssistanceSaisieModeles = chkSaisieModele.Checked
            MyPoste.EtiqPrintOnlyMyPoste = chkPrintEtiqMyPoste.Checked
            MyPoste.ShowNumpad = chkNumpad.Checked
            MyPoste.SaisieMontant = chkSaisieMontant.Checked
            MyPoste.SaisieQuantite = chkSaisieQuantite.Checked
            MyPoste.BlocageDeplacementReglement = chkBlocageDeplacement.Checked

            ' The passage settings use a short-lived manager that is saved and disposed here. The
            ' FTP port is assigned only when the text is an integer; otherwise the previously
            ' stored port is kept.
            Using passageMgr As New cCaissePassageMgr
                passageMgr.UsePassage = chkPassage.Checked
                passageMgr.PassageDirectory = ucPassageDirectory.FileName
                passageMgr.PassageFileFormat = CType(cbFormatCompteur.SelectedValue, cCaissePassageMgr.passageFileType)
                passageMgr.PassageFTPAddress = tbFTPAdresse.Text
                If cTools.IsInteger(tbFTPPort.Text) Then passageMgr.PassageFTPPort = CInt(tbFTPPort.Text)
                passageMgr.PassageFTPUser = tbFTPUser.Text
                passageMgr.PassageFTPPassword = tbFTPPassword.Text
                passageMgr.PassageFTPDirectory = tbFTPDirectory.Text
                passageMgr.SaveOptions()
            End Using
            ' The card terminal manager exists only for this With block. The serial radio selects
            ' serial mode, and any other state selects IP mode.
            With New cCBOptMgr
                .UseTerminal = chkUseCBTerminal.Checked
                .ComPort = UcCBTerminalPort.PortNumber
                If rbTPESerie.Checked Then
                    .ModeConnexion = cCBOptMgr.ModeConnexionTPE.TPEModeSerie
                Else
                    .ModeConnexion = cCBOptMgr.ModeConnexionTPE.TPEModeIP
                End If
                .TerminalIP = UcIPTPEOpt.IPAddress
                .TerminalPort = UcIPTPEOpt.Port
                .SaveOptions()
            End With
            ' The colour is stored as an ARGB integer, and ChangeBackColor rebuilds it with
            ' Color.FromArgb.
            MyPoste.MainWindowBackColor = lblBackColor.BackColor.ToArgb
            ' The flag is True exactly when the "do not load" radio is checked.
            MyPoste.LoadSimpleProductFilter = rbFilterDoNotLoad.Checked
            ' Each Apply call must come before its SaveOptions call, because Apply is what moves
            ' the control values into the global managers. ApplyDisplayOpt assigns every setting
            ' before it tests the hardware, so a display connection failure still lets these
            ' settings be saved.
            ApplyTicketOpt()
            gTicketOptMgr.SaveOptions()
            ApplyDisplayOpt()
            gAfficheurOptMgr.SaveOptions()
            ' The interface choice takes effect immediately on this thread. The checkbox selects
            ' the fixed "sr" culture; otherwise the UI culture is reset to the current culture's
            ' name.
            If chkInterfaceNoDescription.Checked Then
                caisseOptMgr.CurrentInterface = InterfaceLanguage.Reference
                gInterfaceLanguage = InterfaceLanguage.Reference
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("sr")
            Else
                caisseOptMgr.CurrentInterface = InterfaceLanguage.Current
                gInterfaceLanguage = InterfaceLanguage.Current
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(System.Globalization.CultureInfo.CurrentCulture.Name)
            End If
        End If
        ' This runs on both paths, so the workstation id and the interface choice are always
        ' written.
        caisseOptMgr.SaveOptions()
        ' The configuration is re-read before it is copied, so the backup is refreshed
        ' (overwritten) only from a file that can still be read. Any exception shows an error,
        ' disconnects and exits the application with an Abort result.
        Try
            ConfigurationManager.Read("CaisseConfig2")
            My.Computer.FileSystem.CopyFile(CstConfigFile,
                                            CstBackupConfigFile, True)
        Catch ex As Exception
            SyvozaMessage.Show(My.Resources.ErrorErreurDeSauvegardeDeLaConfiguration,
                               My.Resources.ErrorLApplicationDoitEtreRelanceeAfinDeRecupererLesDonnees,
                               ex.Message, My.Resources.TitleSyvozaCaisse)
            gTxMgr.Disconnect()
            Application.Exit()
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            Exit Sub

        End Try

        ' mustReboot is set here by a workstation change. When it is True, the application
        ' disconnects and exits instead of returning OK.
        If mustReboot Then
            SyvozaMessage.Show(My.Resources.TxtLApplicationDoitEtreRelanceePourPrendreEnCompteVosModifications,
                               My.Resources.TitleSyvozaCaisse)
            gTxMgr.Disconnect()
            Application.Exit()
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

#End Region

#Region "Apply Options"

    ''' <summary>
    ''' Copies the ticket and invoice controls into gTicketOptMgr without saving. ValidateForm saves
    ''' afterwards. The test print buttons call it too, so they print with unsaved edits and leave
    ''' those edits in the in-memory global manager.
    ''' </summary>
    Private Sub ApplyTicketOpt()

        gTicketOptMgr.PortName = ucTicketPrintPort.PortName
        gTicketOptMgr.PortConfig = ucTicketPrintPort.PortConfig
        gTicketOptMgr.UseUSBPrinter = rbUSB.Checked
        gTicketOptMgr.USBPrinterName = cbPrinterList.Text
        gTicketOptMgr.UseFiscalPrinter = rbFiscalPrinter.Checked
        gTicketOptMgr.FiscalPrinterIPAddress = UcFiscalPrinterOptions.IPAddress
        gTicketOptMgr.FiscalPrinterPort = UcFiscalPrinterOptions.Port
        ' The ticket slots are laid out as 1–5 headers, 6–10 footers, 11 credit note, 12 deposit
        ' and 13 gift card. These match the indices that the format buttons pass to SetFormatOpt.
        gTicketOptMgr.LblTicket(1) = tbHeader1.Text
        gTicketOptMgr.LblTicket(2) = tbHeader2.Text
        gTicketOptMgr.LblTicket(3) = tbHeader3.Text
        gTicketOptMgr.LblTicket(4) = tbHeader4.Text
        gTicketOptMgr.LblTicket(5) = tbHeader5.Text
        gTicketOptMgr.LblTicket(6) = tbFooter1.Text
        gTicketOptMgr.LblTicket(7) = tbFooter2.Text
        gTicketOptMgr.LblTicket(8) = tbFooter3.Text
        gTicketOptMgr.LblTicket(9) = tbFooter4.Text
        gTicketOptMgr.LblTicket(10) = tbFooter5.Text
        gTicketOptMgr.LblTicket(11) = tbAvoir.Text
        gTicketOptMgr.LblTicket(12) = tbAcompte.Text
        gTicketOptMgr.LblTicket(13) = tbCarteCadeau.Text

        ' Invoice slots run only from 1 to 10: five headers then five footers, with no credit
        ' note, deposit or gift card lines.
        gTicketOptMgr.LblFacture(1) = tbHeaderFacture1.Text
        gTicketOptMgr.LblFacture(2) = tbHeaderFacture2.Text
        gTicketOptMgr.LblFacture(3) = tbHeaderFacture3.Text
        gTicketOptMgr.LblFacture(4) = tbHeaderFacture4.Text
        gTicketOptMgr.LblFacture(5) = tbHeaderFacture5.Text
        gTicketOptMgr.LblFacture(6) = tbFooterFacture1.Text
        gTicketOptMgr.LblFacture(7) = tbFooterFacture2.Text
        gTicketOptMgr.LblFacture(8) = tbFooterFacture3.Text
        gTicketOptMgr.LblFacture(9) = tbFooterFacture4.Text
        gTicketOptMgr.LblFacture(10) = tbFooterFacture5.Text

        gTicketOptMgr.NoTicket = chkNoTicket.Checked
        gTicketOptMgr.NoOpenDrawer = chkNoOpenDrawer.Checked
        gTicketOptMgr.HidePVOnServiceTicket = chkHidePVOnService.Checked
        gTicketOptMgr.Vendeur = chkVendeur.Checked
        gTicketOptMgr.FullVendeur = chkFullVendeur.Checked
        gTicketOptMgr.Regl = ChkReglement.Checked
        gTicketOptMgr.Rendu = chkRendu.Checked
        gTicketOptMgr.Numero = chkNumTicket.Checked
        gTicketOptMgr.Heure = chkHeure.Checked
        gTicketOptMgr.TVA = chkTVA.Checked
        gTicketOptMgr.Remise = chkRemise.Checked
        gTicketOptMgr.RemiseDetail = chkRemiseDetail.Checked
        gTicketOptMgr.HideRemiseMotif = chkHideRemiseMotif.Checked
        gTicketOptMgr.DoubleAcompte = chkDoubleAcompte.Checked
        gTicketOptMgr.Francs = chkFrancs.Checked
        gTicketOptMgr.Fidelite = chkFidelite.Checked
        gTicketOptMgr.ReglFact = chkReglementFacture.Checked
        ' The numeric control's Decimal value is converted to an Integer line count.
        gTicketOptMgr.LineFeed = CInt(tbLineFeed.Value)
        gTicketOptMgr.Thermique = chkThermique.Checked
        gTicketOptMgr.ForceASCIIPrinter = chkForceASCII.Checked
        gTicketOptMgr.PrintCheque = chkUseChequePrinter.Checked
        gTicketOptMgr.OrdreCheque = tbOrdreChq.Text
        gTicketOptMgr.VilleCheque = tbVilleChq.Text
        ' LineLabelFormat is keyed by a Boolean: False for tickets and True for invoices. Both
        ' values come from the label Tags set by the line content dialogs.
        gTicketOptMgr.LineLabelFormat(False) = CStr(lblTicketLineContent.Tag)
        gTicketOptMgr.LineLabelFormat(True) = CStr(lblFactureLineContent.Tag)
        gTicketOptMgr.mailTicketSubject = tbMailTicketSubject.Text
        gTicketOptMgr.mailTicketMessage = tbMailTicketMessage.Text
        gTicketOptMgr.mailTicketLogoFile = ucLogoFileSelector.FileName
    End Sub

    ''' <summary>
    ''' Copies the display controls into gAfficheurOptMgr and, when the display is enabled, runs a
    ''' live test. The settings are assigned before the test, so a failed connection only skips the
    ''' test.
    ''' </summary>
    Private Sub ApplyDisplayOpt()
        gAfficheurOptMgr.UseDisplay = chkUseDisplay.Checked

        gAfficheurOptMgr.ComPort = ucDisplayPort.PortNumber
        gAfficheurOptMgr.ComPortConfig = ucDisplayPort.PortConfig

        gAfficheurOptMgr.Msg1Line1 = tbMsg1Line1.Text
        gAfficheurOptMgr.Msg1Line2 = tbMsg1Line2.Text
        gAfficheurOptMgr.UseMsg1 = chkMsg1.Checked
        gAfficheurOptMgr.Msg2Line1 = tbMsg2Line1.Text
        gAfficheurOptMgr.Msg2Line2 = tbMsg2Line2.Text
        gAfficheurOptMgr.UseMsg2 = chkMsg2.Checked
        gAfficheurOptMgr.Msg3Line1 = tbMsg3Line1.Text
        gAfficheurOptMgr.Msg3Line2 = tbMsg3Line2.Text
        gAfficheurOptMgr.UseMsg3 = chkMsg3.Checked
        ' When neither the scroll radio nor the rotate radio is checked, the mode falls back to
        ' adUniqueNDefil.
        If rbDefile.Checked Then
            gAfficheurOptMgr.ModeAffichage = cAfficheur.AffDisplayMethod.adDefilement
        ElseIf rbTourne.Checked Then
            gAfficheurOptMgr.ModeAffichage = cAfficheur.AffDisplayMethod.adConsecutif
        Else
            gAfficheurOptMgr.ModeAffichage = cAfficheur.AffDisplayMethod.adUniqueNDefil
        End If
        ' The test opens the display, reports the configured COM port if the display is not open,
        ' and otherwise clears it, loads all three messages and shows them using the enable flags
        ' and the chosen mode.
        If gAfficheurOptMgr.UseDisplay Then
            Using afficheur As New cAfficheur
                If Not afficheur.IsOpen Then
                    SyvozaMessage.Show(My.Resources.ErrorInitialisationDeLAfficheurErreurDeConnexion,
                                       String.Format(My.Resources.ErrorFormatingVerifiezQueLAfficheurEstBrancheeSurLePortCOM0EtQuIl,
                                                     gAfficheurOptMgr.ComPort),
                                       My.Resources.ErrorErreurDAcces, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                afficheur.Clear()
                afficheur.SetMessage(1, gAfficheurOptMgr.Msg1Line1, gAfficheurOptMgr.Msg1Line2)
                afficheur.SetMessage(2, gAfficheurOptMgr.Msg2Line1, gAfficheurOptMgr.Msg2Line2)
                afficheur.SetMessage(3, gAfficheurOptMgr.Msg3Line1, gAfficheurOptMgr.Msg3Line2)
                afficheur.DisplayMessage(gAfficheurOptMgr.UseMsg1, gAfficheurOptMgr.UseMsg2, gAfficheurOptMgr.UseMsg3,
                               gAfficheurOptMgr.ModeAffichage)
            End Using
        End If

    End Sub

#End Region

#Region "Ticket Format Setup"

    ''' <summary>
    ''' Edits one ticket slot's format in a modal dialog. The stored value is replaced only on OK,
    ''' so Cancel keeps the previous format. The change goes straight to the global manager and is
    ''' persisted when ValidateForm saves it.
    ''' </summary>
    Private Sub SetFormatOpt(ByVal i As Integer)
        Using dlg As New frmTicketLineFormat
            dlg.Init(gTicketOptMgr.FmtTicket(i))
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                gTicketOptMgr.FmtTicket(i) = dlg.Result
            End If
        End Using
    End Sub

    Private Sub btFmtHeader1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtHeader1.Click
        SetFormatOpt(1)
    End Sub

    Private Sub btFmtHeader2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtHeader2.Click
        SetFormatOpt(2)
    End Sub

    Private Sub btFmtHeader3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtHeader3.Click
        SetFormatOpt(3)
    End Sub

    Private Sub btFmtHeader4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtHeader4.Click
        SetFormatOpt(4)
    End Sub

    Private Sub btFmtHeader5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtHeader5.Click
        SetFormatOpt(5)
    End Sub

    Private Sub btFmtFooter1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtFooter1.Click
        SetFormatOpt(6)
    End Sub

    Private Sub btFmtFooter2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtFooter2.Click
        SetFormatOpt(7)
    End Sub

    Private Sub btFmtFooter3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtFooter3.Click
        SetFormatOpt(8)
    End Sub

    Private Sub btFmtFooter4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtFooter4.Click
        SetFormatOpt(9)
    End Sub

    Private Sub btFmtFooter5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtFooter5.Click
        SetFormatOpt(10)
    End Sub

#End Region

#Region "Facture Format Setup"

    ''' <summary>
    ''' Works the same way as SetFormatOpt, but on invoice slots 1–10.
    ''' </summary>
    Private Sub SetFormatFactureOpt(ByVal i As Integer)
        Using dlg As New frmTicketLineFormat
            dlg.Init(gTicketOptMgr.FmtFacture(i))
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                gTicketOptMgr.FmtFacture(i) = dlg.Result
            End If
        End Using
    End Sub

    Private Sub btFmtHeaderFacture1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtHeaderFacture1.Click
        SetFormatFactureOpt(1)
    End Sub

    Private Sub btFmtHeaderFacture2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtHeaderFacture2.Click
        SetFormatFactureOpt(2)
    End Sub

    Private Sub btFmtHeaderFacture3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtHeaderFacture3.Click
        SetFormatFactureOpt(3)
    End Sub

    Private Sub btFmtHeaderFacture4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtHeaderFacture4.Click
        SetFormatFactureOpt(4)
    End Sub

    Private Sub btFmtHeaderFacture5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtHeaderFacture5.Click
        SetFormatFactureOpt(5)
    End Sub

    Private Sub btFmtFooterFacture1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtFooterFacture1.Click
        SetFormatFactureOpt(6)
    End Sub

    Private Sub btFmtFooterFacture2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtFooterFacture2.Click
        SetFormatFactureOpt(7)
    End Sub

    Private Sub btFmtFooterFacture3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtFooterFacture3.Click
        SetFormatFactureOpt(8)
    End Sub

    Private Sub btFmtFooterFacture4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtFooterFacture4.Click
        SetFormatFactureOpt(9)
    End Sub

    Private Sub btFmtFooterFacture5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFmtFooterFacture5.Click
        SetFormatFactureOpt(10)
    End Sub

#End Region

#Region "Change Background Color"

    ''' <summary>
    ''' The dialog starts from the saved workstation colour, not from the label's current colour.
    ''' The new choice stays only on the label until ValidateForm stores it. For example, if the
    ''' colour is picked twice before validating, the second dialog opens on the old saved colour.
    ''' </summary>
    Private Sub ChangeBackColor()
        ColorDialog1.Color = Color.FromArgb(MyPoste.MainWindowBackColor)
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblBackColor.BackColor = ColorDialog1.Color

        End If
    End Sub

#End Region

#Region "Copy Ticket Options"

    ''' <summary>
    ''' The formats are copied into the manager immediately, but the texts go only to the invoice
    ''' text boxes and reach the manager when ApplyTicketOpt runs. The loop stops at 10 because
    ''' invoices have no slots 11–13.
    ''' </summary>
    Private Sub CopyTicketOptionsToFactOptions()
        For i As Integer = 1 To 10
            gTicketOptMgr.FmtFacture(i) = gTicketOptMgr.FmtTicket(i)
        Next
        'avoir, acompte, carte cadeau pas dans facture
        tbHeaderFacture1.Text = tbHeader1.Text
        tbHeaderFacture2.Text = tbHeader2.Text
        tbHeaderFacture3.Text = tbHeader3.Text
        tbHeaderFacture4.Text = tbHeader4.Text
        tbHeaderFacture5.Text = tbHeader5.Text
        tbFooterFacture1.Text = tbFooter1.Text
        tbFooterFacture2.Text = tbFooter2.Text
        tbFooterFacture3.Text = tbFooter3.Text
        tbFooterFacture4.Text = tbFooter4.Text
        tbFooterFacture5.Text = tbFooter5.Text
    End Sub

    ''' <summary>
    ''' The passage checkbox enables its controls. The FTP group is also shown only for the KerViz
    ''' file format, and that visibility decides whether ValidateForm calls CheckFTPParameters.
    ''' </summary>
    Private Sub UpdatePAssageOptionDisplay()
        ucPassageDirectory.Enabled = chkPassage.Checked
        cbFormatCompteur.Enabled = chkPassage.Checked
        gbCompteurFTP.Enabled = chkPassage.Checked
        gbCompteurFTP.Visible = chkPassage.Checked AndAlso CInt(cbFormatCompteur.SelectedValue) = cCaissePassageMgr.passageFileType.passageFileKerViz
    End Sub

#End Region

#Region "Validation des données FTP"

    ''' <summary>
    ''' Every FTP field must be non-empty, and only then is the port checked for being an integer.
    ''' For example, "21" passes and "21a" fails the second test. Each failure shows a message and
    ''' returns False.
    ''' </summary>
    Private Function CheckFTPParameters() As Boolean
        If String.IsNullOrEmpty(tbFTPAdresse.Text) OrElse
           String.IsNullOrEmpty(tbFTPDirectory.Text) OrElse
           String.IsNullOrEmpty(tbFTPUser.Text) OrElse
           String.IsNullOrEmpty(tbFTPPassword.Text) OrElse
           String.IsNullOrEmpty(tbFTPPort.Text) Then
            SyvozaMessage.Show(My.Resources.TousLesParamètresFTPDoiventÊtreSaisis,
                               My.Resources.ParamètresFTPDeComptage)
            Return False
        End If

        If Not cTools.IsInteger(tbFTPPort.Text) Then
            SyvozaMessage.Show(My.Resources.LePortDoitÊtreUnNombreEntier,
                               My.Resources.ParamètresFTPComptage)
            Return False
        End If

        Return True
    End Function

#End Region

    ''' <summary>
    ''' OK and F8 both run the same validation, and each closes the form only through the
    ''' DialogResult it sets.
    ''' </summary>
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateForm()
    End Sub

    Private Sub frmOptions_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Windows.Forms.Keys.F8 Then
            ValidateForm()
        End If
    End Sub
#Region "Applicable"

    ''' <summary>
    ''' Complete update can be enabled only while data update is checked.
    ''' </summary>
    Private Sub chkUpdateData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUpdateData.CheckedChanged
        chkCompleteUpdate.Enabled = chkUpdateData.Checked
    End Sub

    ''' <summary>
    ''' Slots 11, 12 and 13 are the credit note, deposit and gift card ticket lines, which have no
    ''' invoice equivalent.
    ''' </summary>
    Private Sub btFormatAvoir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFormatAvoir.Click
        SetFormatOpt(11)
    End Sub

    Private Sub btFormatAcompte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFormatAcompte.Click
        SetFormatOpt(12)
    End Sub

    Private Sub btFormatCarteCadeau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFormatCarteCadeau.Click
        SetFormatOpt(13)
    End Sub

    ''' <summary>
    ''' Applies the unsaved controls first, so the test prints what the user is currently editing.
    ''' </summary>
    Private Sub btTestPrintTicket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btTestPrintTicket.Click
        ApplyTicketOpt()
        TestPrint(False)
    End Sub

    Private Sub btTestPrintFacture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btTestPrintFacture.Click
        ApplyTicketOpt()
        TestPrint(True)
    End Sub

    Private Sub btCopyTicketToFact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCopyTicketToFact.Click
        CopyTicketOptionsToFactOptions()
    End Sub

    Private Sub btBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btBackColor.Click
        ChangeBackColor()
    End Sub

#End Region

    ''' <summary>
    ''' Each tab sets its help page. A tab not listed here leaves the previous help index in place.
    ''' </summary>
    Private Sub dtOptions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtOptions.SelectedIndexChanged
        Select Case dtOptions.SelectedTab.Name
            Case dtpAfficheur.Name
                Me.HelpIndex = slBase.HelpPage.optionclientafficheur
            Case dtpExtendedOpt.Name
                Me.HelpIndex = slBase.HelpPage.optionclientoptionextendu
            Case dtpFacture.Name
                Me.HelpIndex = slBase.HelpPage.optionclientfacture
            Case dtpGeneral.Name
                Me.HelpIndex = slBase.HelpPage.optionclientgeneral
            Case dtpInit.Name
                Me.HelpIndex = slBase.HelpPage.optionclientinitialisation
            Case dtpTicket.Name
                Me.HelpIndex = slBase.HelpPage.optionclientticket
            Case dtpTicketPrinterOpt.Name
                Me.HelpIndex = slBase.HelpPage.optionclienttypeimprimante
        End Select
    End Sub

    ''' <summary>
    ''' Each printer type radio enables only its own settings control, and it disables that control
    ''' again when unchecked.
    ''' </summary>
    Private Sub rbSerie_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSerie.CheckedChanged
        ucTicketPrintPort.Enabled = rbSerie.Checked
    End Sub

    Private Sub rbUSB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUSB.CheckedChanged
        cbPrinterList.Enabled = rbUSB.Checked
    End Sub

    Private Sub rbFiscalPrinter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFiscalPrinter.CheckedChanged
        UcFiscalPrinterOptions.Enabled = rbFiscalPrinter.Checked
    End Sub

    ''' <summary>
    ''' The dialog is seeded with the stored configuration string from the label's Tag. On OK the
    ''' label shows the readable form and the Tag keeps the configuration string, which
    ''' ApplyTicketOpt then writes.
    ''' </summary>
    Private Sub btChangeTicketLineContent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChangeTicketLineContent.Click
        Using dlg As New frmTicketLineContent
            If dlg.ShowDialog(CStr(lblTicketLineContent.Tag)) = Windows.Forms.DialogResult.OK Then
                lblTicketLineContent.Text = dlg.ReadableString
                lblTicketLineContent.Tag = dlg.ConfigString
            End If
        End Using
    End Sub

    Private Sub btChangeFactureLineContent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChangeFactureLineContent.Click
        Using dlg As New frmTicketLineContent
            If dlg.ShowDialog(CStr(lblFactureLineContent.Tag)) = Windows.Forms.DialogResult.OK Then
                lblFactureLineContent.Text = dlg.ReadableString
                lblFactureLineContent.Tag = dlg.ConfigString
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Reacts only while the form is visible, so changes made while the form loads show no restart
    ''' warning. This also means chkVenteAssistLarge's enabled state is updated only while the form
    ''' is visible.
    ''' </summary>
    Private Sub chkVenteAssist_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVenteAssist.CheckedChanged
        If Me.Visible Then
            SyvozaMessage.Show(My.Resources.LApplicationDevraÊtreRedémarréePourPouvoirPrendreEnCompteCetteOption,
                               My.Resources.TitleAttention)
            chkVenteAssistLarge.Enabled = chkVenteAssist.Checked

        End If
    End Sub

    Private Sub chkPassage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPassage.CheckedChanged
        UpdatePAssageOptionDisplay()
    End Sub

    ''' <summary>
    ''' Uses the same visibility rule as UpdatePAssageOptionDisplay, so the FTP check in
    ''' ValidateForm follows the selected format.
    ''' </summary>
    Private Sub cbFormatCompteur_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFormatCompteur.SelectedIndexChanged
        gbCompteurFTP.Visible = chkPassage.Checked AndAlso CInt(cbFormatCompteur.SelectedValue) = cCaissePassageMgr.passageFileType.passageFileKerViz
    End Sub
End Class
