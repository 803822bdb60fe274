''' <summary>
''' Lists purchase vouchers read through dcFidelDataContext and lets the user pick one, browse an
''' account's vouchers, or search them to send SMS, depending on SelectionMode. InitializeDialog
''' shows or hides controls for the chosen mode and fills four summary labels. The overridden search
''' hooks then shape the grid, fill it from one composed LINQ query, and handle an empty result. In
''' sale mode, MontantVente and lstBonsVente narrow the list, btOK checks the chosen voucher against
''' the sale and the creation day, and Selection returns its id. In search mode, SendSMS batches one
''' message per distinct loyalty account found in the grid.
''' </summary>
Public Class frmRechBonAchatFidel
    Inherits slBaseGrid.frmBaseRech

    ''' <summary>
    ''' Loyalty account filter, set by the ShowDialog overload; 0 means no account filter, and it
    ''' also makes the Fidélité column visible.
    ''' </summary>
    Private _idFidel As Integer = 0
    ''' <summary>
    ''' Used as column indexes into fgResult, so each member up to isExpired must stay in the same
    ''' position as its entry in myColList; lastCol has no entry there.
    ''' </summary>
    Private Enum coldef
        id
        codeBon
        label
        montant
        pourcent
        dateCrea
        magasinCrea
        dateDebut
        dateExp
        montantMin
        idFidel
        isUsed
        isExpired
        lastCol
    End Enum
    ''' <summary>
    ''' Stat has the same value as Recherche, so every Select Case on mode treats the two the same
    ''' way.
    ''' </summary>
    Public Enum mode
        Vente
        Fidelite
        Recherche
        ' Name used by the back office's voucher search command (statistics).
        Stat = Recherche
    End Enum
    Private _SelectionMode As mode
    ''' <summary>
    ''' InitializeDialog reads this to pick the layout, so callers have to set it before that runs.
    ''' </summary>
    Public Property SelectionMode As mode
        Get
            Return _SelectionMode
        End Get
        Set(value As mode)
            _SelectionMode = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the account before the base dialog opens, so PreProcessSearch and FillGrid see it;
    ''' pass 0 to list vouchers of all accounts.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal idFidel As Integer) As DialogResult
        _idFidel = idFidel
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        MyBase.SetIcon(My.Resources.BonAchat_16)

        MyBase.ColList = myColList

        fgAllowEdit = False
        fgAllowGrouping = False
        hasTotalRow = False
        btPrint.Visible = False

        ' Runs once at setup over the whole table, so the totals ignore the search filters.
        DisplayTotaux()

        ' Vente hides the used, expired and start-date filters and the search panel, and searches
        ' at once; Fidelite keeps the filters but drops OK and code entry; Recherche keeps SMS
        ' sending.
        Select Case SelectionMode
            Case mode.Vente
                AutoSearch = True

                chkShowUsed.Visible = False
                chkShowExpired.Visible = False
                chkDebut.Visible = False
                UcDateDebut.Visible = False
                btClose.Text = My.Resources.Annuler
                btSearch.Visible = False
                pnlRecherche.Visible = False
                btSendSMS.Visible = False

            Case mode.Fidelite
                AutoSearch = True
                btOK.Visible = False
                btEnterCode.Visible = False
                pnlRecherche.Visible = False
                btSendSMS.Visible = False

            Case mode.Recherche
                btOK.Visible = False
                btEnterCode.Visible = False
                UcDateCrea.ProcessKey("a"c)
                UcDateCrea.EndDate(Date.Now.AddDays(-1).Date)            ' Ne pas avoir ceux créés aujourd'hui. Sinon, ils sont automatiquement sélectionnés, ce qui est bcp trop long pour les envoyer par SMS.
                tbExpiration.Value = 10                             ' Ne pas laisser pendant n'importe combien de temps... sinon ca coince à l'impression de milliers de bons. Et 10 jours c'est large.
                ' Both start locked, but ticking chkExpiration or chkCreation re-enables them
                ' through the CheckedChanged handlers below.
                tbExpiration.Enabled = False
                UcDateCrea.Enabled = False

            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Splits vouchers four ways, by used flag and by expiry against today; a voucher with no
    ''' expiration date counts as not expired, and one expiring today also counts as not expired.
    ''' Sum over an empty list gives 0.
    ''' </summary>
    Private Sub DisplayTotaux()
        Dim db As dcFidelDataContext
        Dim mtList As List(Of Decimal)

        db = New dcFidelDataContext(slConnect.defs.gDBConfigMgr.cxString)

        mtList = (From b In db.BonAchat Where b.isUtilise And (b.dateExpiration Is Nothing OrElse b.dateExpiration >= Now.Date) Select b.montant).ToList
        lblTotal1.Text = String.Format(My.Resources._0BonsSontUtilisésEtNeSontPasArrivésÀExpirationPourUnMontantDe1C, mtList.Count, mtList.Sum)

        mtList = (From b In db.BonAchat Where b.isUtilise And b.dateExpiration < Now.Date Select b.montant).ToList
        lblTotal2.Text = String.Format(My.Resources._0BonsSontUtilisésEtSontArrivésÀExpirationPourUnMontantDe1C, mtList.Count, mtList.Sum)

        mtList = (From b In db.BonAchat Where Not b.isUtilise And (b.dateExpiration Is Nothing OrElse b.dateExpiration >= Now.Date) Select b.montant).ToList
        lblTotal3.Text = String.Format(My.Resources._0BonsSontNonUtilisésEtNeSontPasArrivésÀExpirationPourUnMontantDe1C, mtList.Count, mtList.Sum)

        mtList = (From b In db.BonAchat Where Not b.isUtilise And b.dateExpiration < Now.Date Select b.montant).ToList
        lblTotal4.Text = String.Format(My.Resources._0BonsSontNonUtilisésEtSontArrivésÀExpirationPourUnMontantDe1C, mtList.Count, mtList.Sum)
    End Sub

    ''' <summary>
    ''' -1 means no sale amount was given, and FillGrid then skips the minimum-amount filter.
    ''' </summary>
    Private _MontantVente As Decimal = -1

    Public Property MontantVente() As Decimal
        Get
            Return _MontantVente
        End Get
        Set(ByVal value As Decimal)
            _MontantVente = value
        End Set
    End Property

    ''' <summary>
    ''' Vouchers already applied to the current sale; FillGrid leaves out any row with the same Id.
    ''' </summary>
    Public Property lstBonsVente As List(Of BonAchat)

    Protected Overrides Function PreProcessSearch() As Boolean
        fgResult.Cols(coldef.isUsed).Visible = chkShowUsed.Checked
        fgResult.Cols(coldef.isExpired).Visible = chkShowExpired.Checked
        ' The account column is only useful when vouchers of several accounts can appear.
        fgResult.Cols(coldef.idFidel).Visible = (_idFidel = 0)

        Return True
    End Function

    ''' <summary>
    ''' Composes a deferred query filter by filter and runs it once at ToList; the DefaultIfEmpty
    ''' join keeps vouchers whose creating store has no match and gives them an empty store name.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Dim db As dcFidelDataContext
        db = New dcFidelDataContext(slConnect.defs.gDBConfigMgr.cxString)

        Dim ln1 = (From b In db.BonAchat
                   From m In db.FournMags.Where(Function(magasin) magasin.id = b.idMagCreation).DefaultIfEmpty
               Select b, magasin = If(m Is Nothing, "", m.raison_sociale))

        ' Vouchers with no creating store are dropped whenever the store filter is on.
        If chkFilterMag.Checked Then
            Dim listeMagCritere = slCommun.defs.gMagSelector.SelectedElemListOfInt
            ln1 = From item In ln1 _
                   Where item.b.idMagCreation IsNot Nothing AndAlso listeMagCritere.Contains(item.b.idMagCreation)
        End If

        ' Without an active creation range, only vouchers created before today are kept: a voucher
        ' created today at 09:00 has dateCreation >= Now.Date and is left out.
        If UcDateCrea.Visible AndAlso chkCreation.Checked Then
            ln1 = From item In ln1 _
                  Where item.b.dateCreation >= UcDateCrea.StartDate AndAlso item.b.dateCreation <= UcDateCrea.EndDate
        Else
            ln1 = From item In ln1 _
                  Where item.b.dateCreation < Now.Date
        End If

        ' Visible and ticked gives a start range whose end is pushed one day later; hidden, as in
        ' Vente, keeps only vouchers already started or with no start date; visible but unticked
        ' adds no filter.
        If UcDateDebut.Visible Then
            If chkDebut.Checked Then
                ln1 = From item In ln1 _
                      Where item.b.dateDebut Is Nothing OrElse (item.b.dateDebut >= UcDateDebut.StartDate AndAlso item.b.dateDebut <= UcDateDebut.EndDate.AddDays(1))
            End If
        Else
            ln1 = From item In ln1 _
                  Where item.b.dateDebut Is Nothing OrElse item.b.dateDebut <= Now.Date
        End If

        If _idFidel <> 0 Then
            ln1 = From item In ln1 _
                   Where item.b.idFidelite = _idFidel
        End If

        ' Used on, expired off keeps vouchers not expired plus all used ones; both on adds no
        ' filter; used off keeps unused vouchers, and also drops expired ones unless expired is
        ' ticked.
        If chkShowUsed.Checked Then
            If Not chkShowExpired.Checked Then
                ln1 = From item In ln1 _
                       Where ((item.b.dateExpiration Is Nothing OrElse item.b.dateExpiration >= Now.Date) OrElse item.b.isUtilise = True)
            End If
        Else
            ln1 = From item In ln1 _
                   Where item.b.isUtilise = False
            If Not chkShowExpired.Checked Then
                ln1 = From item In ln1 _
                       Where ((item.b.dateExpiration Is Nothing OrElse item.b.dateExpiration >= Now.Date))
            End If

        End If

        ' With a sale of 30, a voucher with minimum 50 is dropped, while one with minimum 0 is
        ' always kept.
        If MontantVente <> -1 Then
            ln1 = From item In ln1 _
                   Where item.b.montantMin <= Me.MontantVente OrElse item.b.montantMin = 0
        End If

        If tbLabel.Text.Length <> 0 Then
            ln1 = From item In ln1 _
                  Where item.b.label.Contains(tbLabel.Text)
        End If

        ' Keeps vouchers expiring from today through today plus tbExpiration days; with 10 and
        ' today the 1st, expiry dates from the 1st to the 11th pass.
        If chkExpiration.Checked Then
            ln1 = From item In ln1 _
                  Where item.b.dateExpiration IsNot Nothing AndAlso (item.b.dateExpiration <= Now.Date.AddDays(CType(tbExpiration.Value, Integer))) AndAlso item.b.dateExpiration >= Now.Date
        End If

        ' Attention, attention, sinon on a les équipes dedans....
        Dim ln2 = ln1.ToList
        For Each r In ln2
            With r
                ' Rows for vouchers already in lstBonsVente are not added.
                If (lstBonsVente Is Nothing) OrElse (Not lstBonsVente.Any(Function(b) b.Id = r.b.Id)) Then
                    With fgResult.Rows.Add
                        .Item(coldef.id) = r.b.Id
                        .Item(coldef.codeBon) = r.b.codeBon
                        .Item(coldef.label) = r.b.label
                        .Item(coldef.montant) = r.b.montant
                        .Item(coldef.pourcent) = r.b.pourcent
                        .Item(coldef.dateCrea) = r.b.dateCreation
                        .Item(coldef.magasinCrea) = r.magasin
                        .Item(coldef.dateDebut) = r.b.dateDebut
                        .Item(coldef.dateExp) = r.b.dateExpiration
                        .Item(coldef.montantMin) = r.b.montantMin
                        .Item(coldef.isUsed) = r.b.isUtilise
                        .Item(coldef.idFidel) = r.b.idFidelite
                        ' Computed on the client; with no expiration date, the nullable comparison
                        ' yields Nothing, not False.
                        .Item(coldef.isExpired) = (r.b.dateExpiration < DateAndTime.Now.Date)
                    End With
                End If
            End With
        Next

        ' Count of query results, taken from the list the grid rows were built from.
        Return ln2.Count
    End Function

    Protected Overrides Function PostProcessSearch() As Boolean
        ' An empty list in sale mode ends with Retry, the same result as btEnterCode.
        If SelectionMode = mode.Vente AndAlso dataRows = 0 Then
            DialogResult = Windows.Forms.DialogResult.Retry
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns the id of the selected row, or 0 when no row is selected.
    ''' </summary>
    Public Function Selection() As Integer
        If SelectedRow Is Nothing Then
            Return 0
        End If
        Return CType(SelectedRow.Item(coldef.id), Integer)
    End Function

    ''' <summary>
    ''' Positional descriptors, one per coldef member before lastCol; the extra number passed to id,
    ''' Utilisé and Expiré is kept as given.
    ''' </summary>
    Private myColList As List(Of slCommun.cGridColDesc) = New List(Of slCommun.cGridColDesc) From {
            {New slCommun.cGridColDesc("id", slCommun.cGridColDesc.gridColType.numeric, 1)},
            {New slCommun.cGridColDesc("Code", slCommun.cGridColDesc.gridColType.str)},
            {New slCommun.cGridColDesc("Label", slCommun.cGridColDesc.gridColType.str)},
            {New slCommun.cGridColDesc("Montant", slCommun.cGridColDesc.gridColType.amount)},
            {New slCommun.cGridColDesc("Pourcentage", slCommun.cGridColDesc.gridColType.pct)},
            {New slCommun.cGridColDesc("Date création", slCommun.cGridColDesc.gridColType.dat)},
            {New slCommun.cGridColDesc("Magasin création", slCommun.cGridColDesc.gridColType.str)},
            {New slCommun.cGridColDesc("Date début", slCommun.cGridColDesc.gridColType.dat)},
            {New slCommun.cGridColDesc("Date expiration", slCommun.cGridColDesc.gridColType.dat)},
            {New slCommun.cGridColDesc("Montant min", slCommun.cGridColDesc.gridColType.amount)},
            {New slCommun.cGridColDesc("Fidélité", slCommun.cGridColDesc.gridColType.numeric)},
            {New slCommun.cGridColDesc("Utilisé", slCommun.cGridColDesc.gridColType.bool, 1)},
            {New slCommun.cGridColDesc("Expiré", slCommun.cGridColDesc.gridColType.bool, 1)}
        }

    ''' <summary>
    ''' Picks an SMS model, loads the active loyalty formula, builds one message per distinct
    ''' account in the grid while gathering errors, shows a sample, asks for confirmation and sends;
    ''' any exception is rethrown wrapped in SyvozaException.
    ''' </summary>
    Private Sub SendSMS()
        If DataRows = 0 Then
            Exit Sub
        End If

        Try
            Dim frmMdl As New frmSMSModelList
            ' Anything but OK on the model list cancels without building a batch.
            If frmMdl.ShowDialog(True) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            ' Extended error message
            Dim frmMsg As New slTools.frmExtendedMessage()
            frmMsg.Title = "Envoi de SMS"

            ' Gestion de la fidélité active
            Dim lstClientDone As New List(Of Integer)

            ' Des fois, il merde. Ben pas de bol. Le config mobile a déjà planté sur la base suite à une erreur d"init. Le SMS sent masqué doit faire ce test, et tester que la formule SMS est OK.
            ' On recupere donc la forumule active
            Dim _fid As ucBaseFidel = Nothing
            utils.GetFidel(_fid)
            ' The formula is loaded into _fid before StartSMSBatch receives it.
            _fid.Initialize(utils.GetFormuleFidelite())

            Using eSms As New cSMS()
                eSms.StartSMSBatch(frmMdl.Result, _fid)

                'Pour chaque ligne de la table
                For idx = firstDataRow To lastDataRow

                    'Traitement d'une ligne de la table
                    Dim id = CInt(fgResult(idx, coldef.idFidel))

                    ' An account listed with several vouchers still gets only one message.
                    If Not lstClientDone.Contains(id) Then
                        lstClientDone.Add(id)

                        Dim mdl As New SMSFidelData

                        ' Nothing means the data is ready to encode; a non-empty string is an
                        ' error to report; an empty string skips the account without a message.
                        Dim str = cSMS.GetFidelSMSData(id, mdl)

                        If str Is Nothing Then
                            Using db As New dcFidelDataContext(slConnect.defs.gDBConfigMgr.cxString)
                                ' Cool, on a des infos, il faut encoder le message
                                Dim strMessage = eSms.AddMessageToBatch(mdl)
                                ' A non-Nothing return from AddMessageToBatch is treated as an
                                ' error line for that account.
                                If Not strMessage = Nothing Then frmMsg.AddLine(strMessage, slTools.frmExtendedMessage.MessageLevel.ErrorLevel)
                            End Using
                        ElseIf str.Length <> 0 Then
                            frmMsg.AddLine(str, slTools.frmExtendedMessage.MessageLevel.ErrorLevel)
                        End If
                    End If
                Next

                ' With nothing to send, any gathered errors are still shown, without a cancel
                ' option, before leaving.
                If eSms.IsBatchEmpty() Then
                    frmMsg.Description = My.Resources.AucunSMSNeVaÊtreEnvoyé
                    frmMsg.AllowCancel = False
                    frmMsg.ShowDialog()
                    Exit Sub
                End If

                'Notre batch de message est prêt. Il suffit de l'envoyer.
                Dim bRes = slTools.SyvozaMessage.Show(My.Resources.VoiciUnExempleDeSMSQueVousAllezEnvoyer, eSms.GetSMSSample, vbNewLine & My.Resources.ConfirmezVousLEnvoi, My.Resources.EnvoiDeSMS, slTools.SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question)

                If bRes = System.Windows.Forms.DialogResult.No Then Exit Sub

                ' When errors were gathered, the count and the confirmation appear in the message
                ' form next to them; otherwise a plain yes/no box is shown.
                If frmMsg.HasMessage Then
                    frmMsg.AllowCancel = True
                    frmMsg.Description = String.Format(My.Resources.VousAllezEnvoyer0SMS, eSms.RealMessageCount) & vbNewLine & My.Resources.ConfirmezLEnvoi
                    If frmMsg.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
                Else
                    If slTools.SyvozaMessage.Show(String.Format(My.Resources.VousAllezEnvoyer0SMS, eSms.RealMessageCount), My.Resources.ConfirmezVousLEnvoi, My.Resources.EnvoiDeSMS, slTools.SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then Exit Sub
                End If

                ' Every earlier Exit Sub inside the Using still disposes eSms without sending.
                eSms.SendSMSBatch()
            End Using
        Catch ex As Exception
            Throw New slTools.cTools.SyvozaException(My.Resources.ErreurDEnvoiDesSMS, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Retry tells the caller to switch to code entry instead of a list selection.
    ''' </summary>
    Private Sub btEnterCode_Click(sender As Object, e As EventArgs) Handles btEnterCode.Click
        DialogResult = Windows.Forms.DialogResult.Retry
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only sale mode with a selected row is checked. A voucher worth more than the sale, e.g. 50
    ''' against 30, is handled by the RenduSurBonAchat option, and None keeps the form open.
    ''' </summary>
    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        If SelectionMode = mode.Vente AndAlso Not SelectedRow Is Nothing Then
            If CType(SelectedRow.Item(coldef.montant), Decimal) > Me.MontantVente Then
                Select Case slCommun.defs.gGlobalOptions.RenduSurBonAchat
                    Case slCommun.defs.RenduBonAchat.Refus
                        slTools.SyvozaMessage.Show(My.Resources.LeMontantDeLaVenteEstInférieurAuMontantDuBon, My.Resources.BonDAchat, _
                                                             slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Stop)
                        DialogResult = Windows.Forms.DialogResult.None
                        Exit Sub
                    Case slCommun.defs.RenduBonAchat.AutoSolde
                        ' vbOK has the value of DialogResult.OK.
                        DialogResult = vbOK
                    Case slCommun.defs.RenduBonAchat.Demande
                        If slTools.SyvozaMessage.Show(My.Resources.LeMontantDeLaVenteEstInférieurAuMontantDuBon, My.Resources.SiVousConfirmezLeSoldeDuBonDAchatSeraPerdu, My.Resources.ConfirmezVous, _
                                                             My.Resources.BonDAchat, slTools.SyvozaMessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning) = vbYes Then
                            ' Confirming closes with OK, after the cashier accepted
                            ' that the remaining balance is lost.
                            DialogResult = Windows.Forms.DialogResult.OK
                        Else
                            DialogResult = Windows.Forms.DialogResult.None
                            Exit Sub
                        End If
                End Select
            End If
            ' Runs after the amount check, so a voucher created today is refused even when that
            ' check had set OK.
            If CType(SelectedRow.Item(coldef.dateCrea), Date) = Now.Date Then
                slTools.SyvozaMessage.Show(My.Resources.VousNousPouvezPasUtiliserUnBonDAchatLeJourDeSonÉmission, My.Resources.BonDAchat)
                DialogResult = Windows.Forms.DialogResult.None
            End If
        End If
    End Sub

    Private Sub btSendSMS_Click(sender As Object, e As EventArgs) Handles btSendSMS.Click
        SendSMS()
    End Sub

    ''' <summary>
    ''' Each filter checkbox enables only its own input control; the search reads the checkbox
    ''' states, not the Enabled flags.
    ''' </summary>
    Private Sub chkCreation_CheckedChanged(sender As Object, e As EventArgs) Handles chkCreation.CheckedChanged
        UcDateCrea.Enabled = chkCreation.Checked
    End Sub

    Private Sub chkExpiration_CheckedChanged(sender As Object, e As EventArgs) Handles chkExpiration.CheckedChanged
        tbExpiration.Enabled = chkExpiration.Checked
    End Sub

    Private Sub chkDebut_CheckedChanged(sender As Object, e As EventArgs) Handles chkDebut.CheckedChanged
        UcDateDebut.Enabled = chkDebut.Checked
    End Sub
End Class
