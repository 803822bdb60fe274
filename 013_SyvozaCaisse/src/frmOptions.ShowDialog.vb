' Fills the options dialog from the shared option managers and then opens it modally, in one of
' two modes. If the workstation already has an identifier, every settings tab is loaded from the
' workstation record, the ticket, customer-display, passage-counter and card-terminal managers,
' and the General tab is shown. If it has none, only the initialisation tab stays visible and the
' user must pick a workstation at administrator level. The three read-only properties are for the
' caller to read after the dialog closes.
Imports System.Drawing.Printing
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slCommun.Utils
Imports Syvoza.slCaisse
Imports Syvoza.slConnect


Partial Public Class frmOptions
    Inherits Syvoza.slBase.frmBaseDlg

    Public ReadOnly Property MustUpdateData() As Boolean
        Get
            Return chkUpdateData.Checked
        End Get
    End Property

    Public ReadOnly Property CompleteDataUpdate() As Boolean
        Get
            ' A box that is checked but disabled still yields False. ShowDialog disables it at the
            ' start and again when there is no connection.
            Return chkCompleteUpdate.Checked And chkCompleteUpdate.Enabled
        End Get
    End Property

    Public ReadOnly Property MustUpdateImages() As Boolean
        Get
            Return ChkUpdateImages.Checked
        End Get
    End Property

    ''' <summary>
    ''' Shadows rather than Overrides, so a call made through a base-class reference skips this
    ''' setup and opens an unfilled dialog.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult

        ' Loop variable for the names of installed printers.
        Dim NomImprimante As String

        SetIcon(My.Resources.Options_16)

        slCommun.Utils.SetTabVisualStyle(dtOptions)


        ' Starts disabled in both modes, so CompleteDataUpdate is False unless something later
        ' enables the box.
        chkCompleteUpdate.Enabled = False

        ' PosteId is converted to Boolean: any non-zero identifier takes the settings branch, and
        ' 0 takes the first-run branch.
        If slBase.defs.MyPoste.PosteId Then

            ' The workstation is already chosen, so the initialisation tab is hidden.
            dtpInit.TabVisible = False

            ' The list of workstations is bound only in the first-run branch: without a data source
            ' the selection does nothing (Mono's ListControl throws instead).
            If cbPoste.DataSource IsNot Nothing Then cbPoste.SelectedValue = slBase.defs.MyPoste.PosteId

            ' An empty per-workstation inventory format falls back to the global one.
            If slBase.defs.MyPoste.FormatInventaire = "" Then
                UcFormatInventaire1.Initialize(slCommun.defs.gGlobalOptions.FormatInventaire)
            Else
                UcFormatInventaire1.Initialize(slBase.defs.MyPoste.FormatInventaire)
            End If


            ' The mapping is inverted: a True flag selects the "do not load" radio, and False
            ' selects "load all".
            If slBase.defs.MyPoste.LoadSimpleProductFilter Then
                rbFilterDoNotLoad.Checked = True
            Else
                rbFilterLoadAll.Checked = True
            End If

            ' The box is only ever set here, never cleared, so for other languages it keeps its
            ' designer state.
            If defs.caisseOptMgr.CurrentInterface = slBase.InterfaceLanguage.English Then
                chkInterfaceNoDescription.Checked = True
            End If


            ' Display and value members are set before DataSource, so the binding uses them
            ' straight away and SelectedValue can match on ID.
            Me.cbFormatCompteur.DisplayMember = "Value"
            Me.cbFormatCompteur.ValueMember = "ID"
            Me.cbFormatCompteur.DataSource = cCaissePassageMgr.ListFormatsFichiersPassage


            ' The manager is disposed at the end of the block, so every value it holds is copied
            ' into the controls inside it.
            Using caissePassageMgr As New cCaissePassageMgr
                Me.chkPassage.Checked = caissePassageMgr.UsePassage
                Me.ucPassageDirectory.FileName = caissePassageMgr.PassageDirectory
                ' SelectedValue is matched against the list's ID values, so the enum is converted
                ' to Integer first.
                Me.cbFormatCompteur.SelectedValue = CInt(caissePassageMgr.PassageFileFormat)


                Me.tbFTPAdresse.Text = caissePassageMgr.PassageFTPAddress
                Me.tbFTPPort.Text = caissePassageMgr.PassageFTPPort.ToString
                Me.tbFTPUser.Text = caissePassageMgr.PassageFTPUser
                Me.tbFTPPassword.Text = caissePassageMgr.PassageFTPPassword
                Me.tbFTPDirectory.Text = caissePassageMgr.PassageFTPDirectory


            End Using

            ' Runs only after the passage checkbox and fields hold their loaded values, so the
            ' display reflects them.
            UpdatePAssageOptionDisplay()

            ' A separate card-terminal manager whose options are loaded here, before any of its
            ' properties are read.
            Dim mgr As New cCBOptMgr
            mgr.LoadOptions()

            Me.chkUseCBTerminal.Checked = mgr.UseTerminal
            ' The terminal panel's enabled state follows the checkbox as loaded.
            Me.pnlTPE.Enabled = Me.chkUseCBTerminal.Checked

            ' Any connection mode other than serial selects the IP radio.
            If mgr.ModeConnexion = cCBOptMgr.ModeConnexionTPE.Serie Then
                Me.rbTPESerie.Checked = True
            Else
                Me.rbTPEIP.Checked = True
            End If

            Me.UcCBTerminalPort.PortNumber = mgr.ComPort
            Me.UcIPTPEOpt.IPAddress = mgr.TerminalIP
            Me.UcIPTPEOpt.Port = mgr.TerminalPort

            ' The back colour is stored as an ARGB integer and is shown as the label's background.
            Me.lblBackColor.BackColor = System.Drawing.Color.FromArgb(slBase.defs.MyPoste.MainWindowBackColor)

            Me.chkPrintPreview.Checked = slBase.defs.MyPoste.DispPrintPrev

            Me.chkUsePreformatedPaper.Checked = slBase.defs.MyPoste.UsePreformatedPaper

            Me.chkPrintRetroTicket.Checked = slBase.defs.MyPoste.PrintRetroTicket

            Me.chkAutoPrintMessage.Checked = slBase.defs.MyPoste.AutoPrintMessage
            Me.rbAutoPrintMessageA4.Checked = slBase.defs.MyPoste.AutoPrintMessageA4

            Me.chkVenteAssist.Checked = slBase.defs.MyPoste.ShowAssistVente
            Me.chkVenteAssistLarge.Checked = slBase.defs.MyPoste.AssistVenteLarge
            Me.chkSaisieModele.Checked = slBase.defs.MyPoste.AssistanceSaisieModeles

            Me.chkPrintEtiqMyPoste.Checked = slBase.defs.MyPoste.EtiqPrintOnlyMyPoste
            Me.chkNumpad.Checked = slBase.defs.MyPoste.ShowNumpad
            Me.chkSaisieMontant.Checked = slBase.defs.MyPoste.SaisieMontant
            Me.chkSaisieQuantite.Checked = slBase.defs.MyPoste.SaisieQuantite

            Me.chkBlocageDeplacement.Checked = slBase.defs.MyPoste.BlocageDeplacementReglement

            Me.ucTicketPrintPort.PortName = slCommun.defs.gTicketOptMgr.PortName
            Me.ucTicketPrintPort.PortConfig = slCommun.defs.gTicketOptMgr.PortConfig
            Me.chkNoTicket.Checked = slCommun.defs.gTicketOptMgr.NoTicket
            Me.chkNoOpenDrawer.Checked = slCommun.defs.gTicketOptMgr.NoOpenDrawer
            Me.chkHidePVOnService.Checked = slCommun.defs.gTicketOptMgr.HidePVOnServiceTicket

            ' Each installed printer's name is appended to the list of printer choices.
            For Each NomImprimante In Printing.PrinterSettings.InstalledPrinters
                Me.cbPrinterList.Items.Add(NomImprimante)
            Next

            rbUSB.Checked = slCommun.defs.gTicketOptMgr.UseUSBPrinter
            ' The printer list can only be edited when USB printing is selected.
            cbPrinterList.Enabled = slCommun.defs.gTicketOptMgr.UseUSBPrinter
            ' The stored name is applied only if it is non-empty. Otherwise the combo box keeps
            ' its default text.
            If (slCommun.defs.gTicketOptMgr.USBPrinterName IsNot Nothing) AndAlso (slCommun.defs.gTicketOptMgr.USBPrinterName.Length <> 0) Then
                cbPrinterList.Text = slCommun.defs.gTicketOptMgr.USBPrinterName
            End If

            ' The fiscal-printer panel is enabled only when the fiscal printer is the selected
            ' mode.
            UcFiscalPrinterOptions.Enabled = slCommun.defs.gTicketOptMgr.UseFiscalPrinter
            rbFiscalPrinter.Checked = slCommun.defs.gTicketOptMgr.UseFiscalPrinter
            UcFiscalPrinterOptions.IPAddress = slCommun.defs.gTicketOptMgr.FiscalPrinterIPAddress
            UcFiscalPrinterOptions.Port = slCommun.defs.gTicketOptMgr.FiscalPrinterPort


            Me.chkHeure.Checked = slCommun.defs.gTicketOptMgr.Heure
            Me.chkRemise.Checked = slCommun.defs.gTicketOptMgr.Remise
            Me.chkRemiseDetail.Checked = slCommun.defs.gTicketOptMgr.RemiseDetail
            Me.chkHideRemiseMotif.Checked = slCommun.defs.gTicketOptMgr.HideRemiseMotif
            Me.chkDoubleAcompte.Checked = slCommun.defs.gTicketOptMgr.DoubleAcompte
            Me.chkFrancs.Checked = slCommun.defs.gTicketOptMgr.Francs
            Me.chkRendu.Checked = slCommun.defs.gTicketOptMgr.Rendu
            Me.tbLineFeed.Value = slCommun.defs.gTicketOptMgr.LineFeed
            Me.chkThermique.Checked = slCommun.defs.gTicketOptMgr.Thermique
            Me.chkForceASCII.Checked = slCommun.defs.gTicketOptMgr.ForceASCIIPrinter

            Me.chkUseChequePrinter.Checked = slCommun.defs.gTicketOptMgr.PrintCheque
            Me.tbOrdreChq.Text = slCommun.defs.gTicketOptMgr.OrdreCheque
            Me.tbVilleChq.Text = slCommun.defs.gTicketOptMgr.VilleCheque

            ' LblTicket uses slots 1 to 5 for header lines, 6 to 10 for footer lines, and 11 to 13
            ' for the credit-note, deposit and gift-card labels.
            Me.tbHeader1.Text = slCommun.defs.gTicketOptMgr.LblTicket(1)
            Me.tbHeader2.Text = slCommun.defs.gTicketOptMgr.LblTicket(2)
            Me.tbHeader3.Text = slCommun.defs.gTicketOptMgr.LblTicket(3)
            Me.tbHeader4.Text = slCommun.defs.gTicketOptMgr.LblTicket(4)
            Me.tbHeader5.Text = slCommun.defs.gTicketOptMgr.LblTicket(5)

            Me.tbFooter1.Text = slCommun.defs.gTicketOptMgr.LblTicket(6)
            Me.tbFooter2.Text = slCommun.defs.gTicketOptMgr.LblTicket(7)
            Me.tbFooter3.Text = slCommun.defs.gTicketOptMgr.LblTicket(8)
            Me.tbFooter4.Text = slCommun.defs.gTicketOptMgr.LblTicket(9)
            Me.tbFooter5.Text = slCommun.defs.gTicketOptMgr.LblTicket(10)

            Me.tbAvoir.Text = slCommun.defs.gTicketOptMgr.LblTicket(11)
            Me.tbAcompte.Text = slCommun.defs.gTicketOptMgr.LblTicket(12)
            Me.tbCarteCadeau.Text = slCommun.defs.gTicketOptMgr.LblTicket(13)

            Me.chkVendeur.Checked = slCommun.defs.gTicketOptMgr.Vendeur
            Me.chkFullVendeur.Checked = slCommun.defs.gTicketOptMgr.FullVendeur
            Me.ChkReglement.Checked = slCommun.defs.gTicketOptMgr.Regl
            Me.chkNumTicket.Checked = slCommun.defs.gTicketOptMgr.Numero
            Me.chkTVA.Checked = slCommun.defs.gTicketOptMgr.TVA
            Me.chkFidelite.Checked = slCommun.defs.gTicketOptMgr.Fidelite

            ' The form is used only to turn the stored line format into readable text. The raw
            ' format goes into Tag so it can be kept unchanged. False asks for the ticket format.
            Using frm As New frmTicketLineContent
                Me.lblTicketLineContent.Text = frm.TransformConfigString(slCommun.defs.gTicketOptMgr.LineLabelFormat(False))
                Me.lblTicketLineContent.Tag = slCommun.defs.gTicketOptMgr.LineLabelFormat(False)
            End Using

            Me.tbMailTicketSubject.Text = slCommun.defs.gTicketOptMgr.mailTicketSubject
            Me.tbMailTicketMessage.Text = slCommun.defs.gTicketOptMgr.mailTicketMessage

            Me.ucLogoFileSelector.FileName = slCommun.defs.gTicketOptMgr.mailTicketLogoFile

            ' LblFacture uses the same layout as the ticket labels: slots 1 to 5 are headers and 6
            ' to 10 are footers.
            Me.tbHeaderFacture1.Text = slCommun.defs.gTicketOptMgr.LblFacture(1)
            Me.tbHeaderFacture2.Text = slCommun.defs.gTicketOptMgr.LblFacture(2)
            Me.tbHeaderFacture3.Text = slCommun.defs.gTicketOptMgr.LblFacture(3)
            Me.tbHeaderFacture4.Text = slCommun.defs.gTicketOptMgr.LblFacture(4)
            Me.tbHeaderFacture5.Text = slCommun.defs.gTicketOptMgr.LblFacture(5)

            Me.tbFooterFacture1.Text = slCommun.defs.gTicketOptMgr.LblFacture(6)
            Me.tbFooterFacture2.Text = slCommun.defs.gTicketOptMgr.LblFacture(7)
            Me.tbFooterFacture3.Text = slCommun.defs.gTicketOptMgr.LblFacture(8)
            Me.tbFooterFacture4.Text = slCommun.defs.gTicketOptMgr.LblFacture(9)
            Me.tbFooterFacture5.Text = slCommun.defs.gTicketOptMgr.LblFacture(10)


            Me.chkReglementFacture.Checked = slCommun.defs.gTicketOptMgr.ReglFact

            Using frm As New frmTicketLineContent
                ' True asks for the invoice line format. Text and Tag are split the same way as
                ' for the ticket.
                Me.lblFactureLineContent.Text = frm.TransformConfigString(slCommun.defs.gTicketOptMgr.LineLabelFormat(True))
                Me.lblFactureLineContent.Tag = slCommun.defs.gTicketOptMgr.LineLabelFormat(True)
            End Using


            ' Options afficheur
            Me.chkUseDisplay.Checked = slCommun.defs.gAfficheurOptMgr.UseDisplay
            ' The customer display's COM port number and its configuration are loaded as a pair.
            Me.ucDisplayPort.PortNumber = slCommun.defs.gAfficheurOptMgr.ComPort
            Me.ucDisplayPort.PortConfig = slCommun.defs.gAfficheurOptMgr.ComPortConfig

            Me.tbMsg1Line1.Text = slCommun.defs.gAfficheurOptMgr.Msg1Line1
            Me.tbMsg1Line2.Text = slCommun.defs.gAfficheurOptMgr.Msg1Line2
            Me.chkMsg1.Checked = slCommun.defs.gAfficheurOptMgr.UseMsg1

            Me.tbMsg2Line1.Text = slCommun.defs.gAfficheurOptMgr.Msg2Line1
            Me.tbMsg2Line2.Text = slCommun.defs.gAfficheurOptMgr.Msg2Line2
            Me.chkMsg2.Checked = slCommun.defs.gAfficheurOptMgr.UseMsg2

            Me.tbMsg3Line1.Text = slCommun.defs.gAfficheurOptMgr.Msg3Line1
            Me.tbMsg3Line2.Text = slCommun.defs.gAfficheurOptMgr.Msg3Line2
            Me.chkMsg3.Checked = slCommun.defs.gAfficheurOptMgr.UseMsg3

            ' A mode outside these three cases leaves all three radios as designed.
            Select Case slCommun.defs.gAfficheurOptMgr.ModeAffichage
                Case cAfficheur.AffDisplayMethod.Defile
                    Me.rbDefile.Checked = True
                Case cAfficheur.AffDisplayMethod.Tourne
                    Me.rbTourne.Checked = True
                Case cAfficheur.AffDisplayMethod.Alterne
                    Me.rbAlterne.Checked = True
            End Select

            ' The settings branch always opens on the General tab.
            dtOptions.SelectedTab = dtpGeneral

            ' Without a server connection, none of the three update boxes can be used, so their
            ' properties report the loaded checked state (or False for the complete update).
            If Not slConnect.defs.gTxMgr.IsConnected Then
                Me.chkCompleteUpdate.Enabled = False
                Me.chkUpdateData.Enabled = False
                Me.ChkUpdateImages.Enabled = False
            End If
        Else

            ' Assigning a workstation requires administrator level, whose password is read from the
            ' database: on first run the program has not loaded the level passwords yet.
            If Not slBase.defs.gAccessRights.PassTable.ContainsKey(slBase.AccessLevel.Administrateur) Then slCommun.Utils.LoadAccessRights()
            ' The dialog's required level is raised to administrator. The password table loaded
            ' just above supplies that level.
            Me.RequiredLevel = slBase.AccessLevel.LevelAdmin

            ' The sort is set before filling, so the list appears ordered by description.
            dvPoste.Sort = "description"

            DSPoste.Fill()

            ' Members are set before DataSource, as for the counter format list, so that "id"
            ' becomes the selected value.
            Me.cbPoste.DisplayMember = "description"
            Me.cbPoste.ValueMember = "id"
            cbPoste.DataSource = dvPoste

            ' Outside master mode, the list is first filtered to unassigned workstations only to
            ' check that at least one is available.
            If Not slCommun.defs.gMasterMode Then
                dvPoste.RowFilter = "assigned=0"
                ' With none available, an error is shown and Cancel is returned without the form
                ' ever being displayed.
                If dvPoste.Count = 0 Then
                    SyvozaMessage.Show(My.Resources.ErrorAucunNouveauPosteDeTravailNePeutEtreAssigne, My.Resources.ErrorUtilisezLApplicationDAdministrationSurLeServeurAfin, My.Resources.ErrorTitleAssignationDePoste, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Hand)
                    RevertToOldLevel = False
                    Return DialogResult.Cancel
                Else
                    ' The filter is cleared again, so the combo box lists every workstation,
                    ' assigned ones included.
                    dvPoste.RowFilter = ""
                End If
            End If

            ' {0} in the resource text is replaced by a line break.
            Me.lblInit.Text = String.Format(My.Resources.TxtPremierLancementDeLApplication0VousDevezChoisirLePoste, vbCrLf)

            dtOptions.SelectedTab = dtpInit

            ' Every other tab is hidden, so the user can do nothing but choose a workstation.
            dtpGeneral.TabVisible = False
            dtpTicketPrinters.TabVisible = False
            dtpTicket.TabVisible = False
            dtpTicketPrinterOpt.TabVisible = False
            dtpExtendedOpt.TabVisible = False
            dtpFacture.TabVisible = False
            dtpAfficheur.TabVisible = False

            ' Focus goes to the workstation list, so the choice can be made straight from the
            ' keyboard.
            Me.ActiveControl = Me.cbPoste

            cbPoste.Select()

            Me.StartPosition = FormStartPosition.CenterScreen

        End If

        ' In the settings branch, reaching here means the controls are filled. The base dialog
        ' then runs modally and its result is passed back to the caller.
        Return MyBase.ShowDialog

    End Function


End Class
