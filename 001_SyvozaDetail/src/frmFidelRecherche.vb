' Provides a search form for loyalty cards: the user sets filters, the matching cards are loaded
' into a grid, and actions can then be run on the results. When a search runs, FillGrid picks one
' of four data views from the period and last-store options and fills the data set. The data set's
' BeforeFill event then calls AddFiltersToDataSet, which turns every active filter into a
' condition on that view. The rows are then copied cell by cell into the grid, whose columns are
' indexed by the colDef enum. Changing any filter disables the action buttons. From the results,
' the user can print labels, send SMS, clear mobile numbers, add a bonus or open a card's detail.
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slCommun.Utils
Imports Syvoza.slTools
Imports Syvoza.slFidele
Imports Syvoza.slConnect

Public Class frmFidelRecherche
    Inherits slBaseGrid.frmBaseRech

#Region "Variables"
    ''' <summary>
    ''' Column indexes of the result grid. The order must match myColList entry for entry: 26
    ''' columns, from sel at 0 to idMag at 25, with lastCol equal to the column count.
    ''' </summary>
    Enum colDef
        sel = 0
        numero
        magasin
        intit
        nom
        prenom
        adresse
        adresse2
        cp
        ville
        mobile
        email
        nbrPassages
        nbrArt
        montant
        dateAnniv
        dateDernierAchat
        dernierMag
        dateCrea
        dateModif
        numInterne
        isOptInSMS
        isOptinMail
        isWrongMobile
        obs
        idMag
        lastCol
    End Enum
    ''' <summary>
    ''' Filter controls that are handled together. Each one disables the action buttons when
    ''' toggled, adds its SQL condition before a fill, and adds a header line when printing. The
    ''' order they are added in is the order of the printed header lines.
    ''' </summary>
    Protected ReadOnly lstFilterControls As New List(Of ucFidelFilter)
    ''' <summary>
    ''' Start of the birthday range as month*100+day, for example 14 March gives 314. It stays 0
    ''' until the date dialog is accepted.
    ''' </summary>
    Dim anniversaireDu As Integer = 0
    Dim anniversaireAu As Integer = 0
    ''' <summary>
    ''' Last dates picked in the birthday dialog, shown again in the picker the next time it opens.
    ''' </summary>
    Dim dateAnniversaireDu As Date = Now
    Dim dateAnniversaireAu As Date = Now
    ''' <summary>
    ''' Grid column descriptors in the same order as colDef. The numbers after some types are passed
    ''' as an extra constructor argument, such as 2 on the amount column.
    ''' </summary>
    Dim myColList As List(Of slCommun.cGridColDesc) = New List(Of slCommun.cGridColDesc) From {
        New slCommun.cGridColDesc(My.Resources.ButtonSel, slCommun.cGridColDesc.gridColType.column_sel, 4),
        New slCommun.cGridColDesc(My.Resources.ButtonNum, slCommun.cGridColDesc.gridColType.column_long),
        New slCommun.cGridColDesc(My.Resources.ButtonMag, slCommun.cGridColDesc.gridColType.column_string),
        New slCommun.cGridColDesc(My.Resources.ButtonIntit, slCommun.cGridColDesc.gridColType.column_string),
        New slCommun.cGridColDesc(My.Resources.ButtonNom, slCommun.cGridColDesc.gridColType.column_string),
        New slCommun.cGridColDesc(My.Resources.ButtonPrenom, slCommun.cGridColDesc.gridColType.column_string),
        New slCommun.cGridColDesc(My.Resources.ButtonAdresse, slCommun.cGridColDesc.gridColType.column_string),
        New slCommun.cGridColDesc("Adresse 2", slCommun.cGridColDesc.gridColType.column_string),
        New slCommun.cGridColDesc(My.Resources.ButtonCP, slCommun.cGridColDesc.gridColType.column_string),
        New slCommun.cGridColDesc(My.Resources.ButtonVille, slCommun.cGridColDesc.gridColType.column_string),
        New slCommun.cGridColDesc(My.Resources.ButtonMobile, slCommun.cGridColDesc.gridColType.column_string),
        New slCommun.cGridColDesc(My.Resources.ButtonEmail, slCommun.cGridColDesc.gridColType.column_string),
        New slCommun.cGridColDesc(My.Resources.ButtonPassages, slCommun.cGridColDesc.gridColType.column_long),
        New slCommun.cGridColDesc(My.Resources.ButtonArticles, slCommun.cGridColDesc.gridColType.column_qte),
        New slCommun.cGridColDesc(My.Resources.ButtonMontant, slCommun.cGridColDesc.gridColType.column_decimal, 2),
        New slCommun.cGridColDesc(My.Resources.ButtonAnniversaire, slCommun.cGridColDesc.gridColType.column_string),
        New slCommun.cGridColDesc(My.Resources.ButtonDernierAchat, slCommun.cGridColDesc.gridColType.column_date),
        New slCommun.cGridColDesc("Dernier Magasin", slCommun.cGridColDesc.gridColType.column_string),
        New slCommun.cGridColDesc(My.Resources.ButtonCreation, slCommun.cGridColDesc.gridColType.column_date),
        New slCommun.cGridColDesc(My.Resources.ButtonModification, slCommun.cGridColDesc.gridColType.column_date),
        New slCommun.cGridColDesc(My.Resources.ButtonNClient, slCommun.cGridColDesc.gridColType.column_string),
        New slCommun.cGridColDesc("Optin SMS", slCommun.cGridColDesc.gridColType.column_bool),
        New slCommun.cGridColDesc("Optin Mail", slCommun.cGridColDesc.gridColType.column_bool),
        New slCommun.cGridColDesc("tel invalide", slCommun.cGridColDesc.gridColType.column_bool),
        New slCommun.cGridColDesc(My.Resources.ButtonObs, slCommun.cGridColDesc.gridColType.column_string, 1),
        New slCommun.cGridColDesc("idMag", slCommun.cGridColDesc.gridColType.column_long, 1)
    }
    ''' <summary>
    ''' Data view chosen by the latest FillGrid. The BeforeFill filter callback reads its
    ''' TableViewName, so it must be set before DSFidelRech.Fill runs. PostFillGrid reads its Count
    ''' afterwards.
    ''' </summary>
    Protected currentDV As C1.Data.C1DataView
    ''' <summary>
    ''' Loyalty object created in the constructor. It is passed to the card detail form and to the
    ''' SMS batch.
    ''' </summary>
    Dim cFidel As ucBaseFidel = Nothing
#End Region

    Sub New()
        InitializeComponent()
        ' The dialog sizer is set to grid auto-size mode, and column 0 is the selection column,
        ' matching colDef.sel.
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        selectionCol = 0
        fgAllowEdit = True
        ColList = myColList
        ' Ajout de tous les controles filtrant dans la liste
        lstFilterControls.Add(ucFDateCrea)
        ' All six filter controls share one CheckedChanged handler, so toggling any of them
        ' disables the action buttons.
        lstFilterControls.Add(ucFDateModif)
        lstFilterControls.Add(ucFDateDerniereVisite)
        lstFilterControls.Add(ucFPassages)
        lstFilterControls.Add(ucFDepartement)
        lstFilterControls.Add(ucFCA)
        For Each fc In lstFilterControls
            AddHandler fc.CheckedChanged, AddressOf CheckedChanged
        Next
        ' ce controle a une validation non triviale
        ucFDepartement.FidelFilterValueCheckCallback = AddressOf DepartementValueCheck


        ' Chargement de la formule de fidélité pour ne lire les infos via dtFidele et éviter les problèmes de formule de fidélité non conforme
        ' (cas existant daus CarteDetail)
        GetFidel(cFidel)
        ' GetFidel fills cFidel by reference, so it is set before Initialize is called on it with
        ' the loyalty formula.
        cFidel.Initialize(GetFormuleFidelite())
    End Sub

    Private Sub frmFidelRecherche_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Exits in the designer so that no list binding or database call runs at design time.
        If DesignMode Then
            Exit Sub
        End If
        cbIntitule.ValueMember = "ID"
        cbIntitule.DisplayMember = "Value"
        cbIntitule.DataSource = listIntitules
        ' The pending-label count comes from the CountFidelPrint stored procedure for the card
        ' label option. PreparePrint then increases it locally.
        lblPrintCount.Value = SqlUtils.ExecReturnProc("CountFidelPrint", "opt", EtiqPrintOpt.ipEtiqCartes, "cnt", 0)
        ' The period option starts disabled. PassageOrCA enables it only while the amount or
        ' visit-count filter is active.
        chkFilterPeriode.Enabled = False

        SetIcon(My.Resources.FidelRechEtend_16)
    End Sub

#Region "Fonctionnement général Grille"

    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        ' Adds the label and SMS buttons to the buttons the base class enables or disables. Every
        ' filter change handler calls this with False.
        btPrintEtiq.Enabled = enable
        btSendSMS.Enabled = enable
        MyBase.EnableActionButtons(enable)

    End Sub

#End Region

#Region "Fonctionnement spécifique recherche carte"

    Private Function EnterDateAnniv() As Boolean
        Using frm As New frmEnterDates
            ' Prefills the picker with the last accepted range so that reopening the dialog does
            ' not reset it.
            frm.SetDaySelector()
            'Initialisation des dates de la date picker avec celles choisies
            'lors de la validattion
            frm.StartDate = dateAnniversaireDu
            frm.EndDate = dateAnniversaireAu
            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                dateAnniversaireDu = frm.StartDate
                dateAnniversaireAu = frm.EndDate
                ' The range is stored as month*100+day so that it can be compared to the moisNaiss
                ' column. For example, 5 December to 10 January gives 1205 and 110, a range that
                ' wraps past year end.
                anniversaireDu = dateAnniversaireDu.Month * 100 + dateAnniversaireDu.Day
                anniversaireAu = dateAnniversaireAu.Month * 100 + dateAnniversaireAu.Day
                chkAnniv.Text = String.Format(My.Resources.TxtFormatAnniversaireDu0Au1, frm.StartDate.ToString("dd/MM"), frm.EndDate.ToString("dd/MM"))
                Return True
            End If
            ' On cancel the previous range and label are kept. chkAnniv_CheckedChanged then
            ' unchecks the birthday option.
            Return False
        End Using
    End Function

    Private Function DepartementValueCheck(ByVal value As Object) As Boolean
        ' Only the length of the text is checked: 1, 2 or 5 characters pass, for example "7", "75"
        ' or "75011". Any other length is refused.
        Dim t = CStr(value).Length
        Return t = 1 OrElse t = 2 OrElse t = 5
    End Function

#End Region

#Region "Lancement de la recherche"

    Protected Overrides Function PreProcessSearch() As Boolean
        'cacher la colonne dernier magasin si option non cochée
        fgResult.Cols(colDef.dernierMag).Visible = chkDisplayLastMag.Checked

        Return True
    End Function

    Protected Overrides Function FillGrid() As Integer

        'Sélection du dataView à utiliser. 
        'Si c.a. ou passage coché et option période cochée, utilisation du DV "période"

        If (ucFCA.HasFilter OrElse ucFPassages.HasFilter) AndAlso chkFilterPeriode.Checked Then
            'utilisation du dataview "période" dans lequel les passages et chiffre d'affaire sont ceux réalisés sur la période choisie. 
            ucDateAchats.Store()
            ' The period path is used only when both are true: an amount or visit filter is
            ' active, and the period option is checked. Otherwise the views over all purchases are
            ' used.
            If chkDisplayLastMag.Checked Then
                currentDV = dvFidelRechPeriodeLastMag
            Else
                currentDV = dvFidelRechPeriode
            End If
        Else
            'utilisation du dataview de base (tout achat confondu)
            If chkDisplayLastMag.Checked Then
                currentDV = dvFidelRechLastMag
            Else
                currentDV = dvFidelRech
            End If
        End If

        'since data grid is filled through direct flexgrid access, call begin/end database search
        'only when data is actually fecthed from database, not when it is taken from cache
        BeginDatabaseSearch()
        ' Only the table of the chosen view is filled. Clear empties the data set first so that
        ' rows from an earlier search do not stay.
        Dim tableNames() As String = {currentDV.TableViewName}

        DSFidelRech.Clear()
        DSFidelRech.Fill(tableNames)

        ' During Fill, the BeforeFill event calls AddFiltersToDataSet, which adds the active
        ' filter conditions to this fill.
        EndDatabaseSearch()

        'remplissage fiche
        FillGrid = 0
        ' With no matching card the return value stays 0 and no grid rows are added.
        If currentDV.Count = 0 Then Exit Function

        For idx As Integer = 0 To currentDV.Count - 1
            ' Progress is the fraction of rows already copied, for example 50 of 200 gives 0.25.
            StepProgressBar(idx / currentDV.Count)
            Dim dataRow As C1.Data.C1DataRow = currentDV(idx)

            Dim gridRow As C1.Win.C1FlexGrid.Row = fgResult.Rows.Add

            gridRow.Item(colDef.numero) = dataRow("id")
            ' The stored title code is turned into display text by GetIntitule.
            gridRow.Item(colDef.intit) = GetIntitule(CInt(dataRow("intitule")))
            gridRow.Item(colDef.nom) = dataRow("nom")
            gridRow.Item(colDef.prenom) = dataRow("prenom")
            gridRow.Item(colDef.magasin) = dataRow("nomMag")
            gridRow.Item(colDef.adresse) = dataRow("adr")
            gridRow.Item(colDef.adresse2) = dataRow("adr2")
            gridRow.Item(colDef.cp) = dataRow("cp")
            gridRow.Item(colDef.ville) = dataRow("ville")
            'sortie numéro format téléphone et non format SMS
            gridRow.Item(colDef.email) = dataRow("email")
            gridRow.Item(colDef.mobile) = dataRow("mobile")
            gridRow.Item(colDef.numInterne) = dataRow("numInterne")
            ' The grid shows opt-in, the inverse of the stored opt-out flags, so a row with
            ' isOptOut = 1 shows as not opted in to SMS. SendSMS skips rows shown as not opted in.
            gridRow.Item(colDef.isOptInSMS) = Not CBool(dataRow("isOptOut"))
            gridRow.Item(colDef.isOptinMail) = Not CBool(dataRow("isMailOptOut"))
            gridRow.Item(colDef.isWrongMobile) = dataRow("isWrongMobile")
            gridRow.Item(colDef.obs) = dataRow("observations")
            gridRow.Item(colDef.idMag) = dataRow("idMag")
            If chkDisplayLastMag.Checked Then
                ' Read only when the option is checked, which is also when a LastMag view was
                ' chosen above.
                gridRow.Item(colDef.dernierMag) = dataRow("dernierMag")
            End If

            'Affichage du nb de passages sur la période
            If chkFilterPeriode.Checked Then
                ' Uses the same period or total choice that AddFiltersToDataSet uses for its SQL
                ' field names, so the shown figures match the filtered ones.
                gridRow.Item(colDef.nbrPassages) = dataRow("nbrPassPer")
                gridRow.Item(colDef.nbrArt) = dataRow("nbrArtPer")
                gridRow.Item(colDef.montant) = dataRow("montantPer")
            Else
                gridRow.Item(colDef.nbrPassages) = dataRow("nbrPassTot")
                gridRow.Item(colDef.nbrArt) = dataRow("nbrArtTot")
                gridRow.Item(colDef.montant) = dataRow("montantTot")
            End If

            'formattage du mois et du jour d'anniversaire
            If chkAnniv.Checked Then
                '----------------
                If dataRow("moisNaiss") Is DBNull.Value Then
                    gridRow.Item(colDef.dateAnniv) = ""
                Else
                    Dim datestr As String
                    Dim nBirthDay As Int32

                    ' moisNaiss holds month*100+day. Mod 100 gives the day and integer division
                    ' gives the month, so 314 becomes "14/3".
                    nBirthDay = CInt(dataRow("moisNaiss"))

                    datestr = CStr(nBirthDay Mod 100) + "/" + CStr(nBirthDay \ 100)

                    If Not (dataRow("anneeNaiss") Is DBNull.Value) Then
                        ' With a known year the text, such as "14/3/1985", is converted by CDate,
                        ' which reads it with the current culture settings. Without a year the
                        ' day/month text is kept as a string.
                        datestr = datestr + "/" & dataRow("anneeNaiss")
                        gridRow.Item(colDef.dateAnniv) = CDate(datestr)
                    Else
                        gridRow.Item(colDef.dateAnniv) = datestr
                    End If
                End If
                '----------------
            End If
            If Not (dataRow("dernierAchat") Is DBNull.Value) Then
                ' Left empty when there is no last purchase. SendSMS then sends "n/a" for this
                ' value.
                gridRow.Item(colDef.dateDernierAchat) = dataRow("dernierAchat")
            End If
            'colonne creation
            gridRow.Item(colDef.dateCrea) = dataRow("dateCreation")
            'colonne modification
            If ucFDateModif.HasFilter Then gridRow.Item(colDef.dateModif) = dataRow("dateModif")
        Next idx
        Return currentDV.Count
    End Function

    Protected Overrides Sub PostFillGrid()
        ' Date columns are shown only when their filter or option is on. The same conditions
        ' decide whether FillGrid filled them.
        fgResult.Cols(colDef.dateAnniv).Visible = chkAnniv.Checked
        fgResult.Cols(colDef.dateDernierAchat).Visible = ucFDateDerniereVisite.HasFilter
        fgResult.Cols(colDef.dateCrea).Visible = ucFDateCrea.HasFilter
        fgResult.Cols(colDef.dateModif).Visible = ucFDateModif.HasFilter
        If currentDV.Count <> 0 Then
            ' The count label is updated only when at least one card was found.
            lblNoResult.Visible = True
            lblNoResult.Text = String.Format(My.Resources.TxtFormatCartes, currentDV.Count)
        End If

        MyBase.PostFillGrid()
    End Sub

#End Region

#Region "Detail/Modif d'une carte"
    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        Using frm As New frmFidelInfo
            ' Opens the detail of the card in this row, looked up by its number. If PrepareData
            ' fails, nothing is shown.
            If Not frm.PrepareData(CInt(gridRow.Item(colDef.numero)), cFidel, Nothing, New ArrayList, New ArrayList) Then Exit Sub

            Select Case frm.ShowDialog
                ' OK or Retry from the detail form runs the search again, so the grid shows the
                ' edited data.
                Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Retry
                    'une des cartes au moins a été modifiée. 
                    'si recherche du mode session, la relancer pour reférer le recherche avec les nouvelles infos
                    ProcessStartSearch()
            End Select
        End Using
    End Sub

#End Region

#Region "Mobile"
    Private Sub CleanCheckedMobile()
        If Not HasRowChecked() Then Exit Sub

        ' Collects the numbers of the checked rows. The query below matches cards by id through
        ' Contains.
        Dim lstID As New List(Of Integer)
        For Each x In CheckedRows()
            lstID.Add(CInt(x.Item(colDef.numero)))
        Next

        Using dc As New dcRechFidelDataContext(gDBConfigMgr.cxString)
            Dim results = From f In dc.CarteFidels Where lstID.Contains(f.id) Select f
            For Each fidel In results
                ' Each matched card's mobile is set to an empty string. SubmitChanges writes all
                ' of them in one call.
                fidel.mobile = ""
            Next
            dc.SubmitChanges()
        End Using

        ' Runs the search again so that the grid no longer shows the cleared numbers.
        ProcessStartSearch()
    End Sub
#End Region

#Region "Bonus fidelité"
    Private Sub BonusFidel()

        ' Requires access to register management on this workstation, at least one checked card
        ' and an accepted amount before anything is written.
        If Not gAccessRights.HasAccess(UserAccess.acCaisses) Then
            SyvozaMessage.Show("Ce poste doit avoir accès à la gestion des caisses pour cette opération", "Bonus fidélité")
            Exit Sub
        End If

        If Not HasRowChecked() Then
            SyvozaMessage.Show("Vous devez au moins sélectionner une carte", "Bonus fidélité")
            Exit Sub
        End If
        Dim montant As Double

        If Not cTools.EnterCurrency("Montant du bonus à ajouter sur les cartes de fidélité sélectionnées ?", montant) Then Exit Sub
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Using dc As New dcRechFidelDataContext(gDBConfigMgr.cxString)
            For Each gridRow In CheckedRows()
                ' One detail entry per checked card. It uses today's date as a short date string,
                ' the "BONUS FIDELITE" label and the card's store from the hidden idMag column.
                ' The entered amount is passed in two places.
                dc.AddFidelDetail(CInt(gridRow(colDef.numero)), Now.ToShortDateString, -1, "BONUS FIDELITE", CInt(gridRow(colDef.idMag)), 1, CDec(montant), CDec(montant), False, 0, False)
            Next
        End Using
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        SyvozaMessage.Show("Operation effectuée.", "Bonus fidélité")
    End Sub

#End Region

#Region "Envoi SMS"

    Private Sub SendSMS()
        ' Nothing is sent when the grid has no data rows. The status form is created first so that
        ' the Finally block can always hide and dispose it.
        If dataRows = 0 Then Exit Sub
        Dim d As New frmStatus()
        Dim frm As frmSMSModelList = Nothing
        Dim fmsg As frmExtendedMessage = Nothing
        Try
            frm = New frmSMSModelList
            ' The SMS template is picked first. Cancelling exits, and Finally still disposes the
            ' forms.
            If frm.ShowDialog(True) <> Windows.Forms.DialogResult.OK Then Exit Sub

            fmsg = New frmExtendedMessage() With {.Title = "Envoi de SMS"}

            Using sUtil As New cSMS
                ' Starts a batch from the chosen template and the loyalty object. Each grid row is
                ' then added to it with AddMessageToBatch.
                sUtil.StartSMSBatch(frm.Result, cFidel)

                ' Goes over every data row in the grid, not only the checked ones. Rows that are
                ' opted out or marked as invalid numbers are logged as errors and skipped.
                For idx As Integer = firstDataRow To lastDataRow
                    If Not CBool(fgResult(idx, colDef.isOptInSMS)) Then
                        fmsg.AddLine($"{fgResult(idx, colDef.numero)}: numéro en Opt Out", frmExtendedMessage.MessageLevel.msgError)
                        Continue For
                    End If

                    If CBool(fgResult(idx, colDef.isWrongMobile)) Then
                        fmsg.AddLine($"{fgResult(idx, colDef.numero)}: numéro invalide", frmExtendedMessage.MessageLevel.msgError)
                        Continue For
                    End If

                    Dim mdat As New SMSFidelData With
                    {
                        .Tel = fgResult(idx, colDef.mobile).ToString.Trim, ' utiliser formatage non SMS
                        .NumCarte = fgResult(idx, colDef.numero).ToString,
                        .Intitule = fgResult(idx, colDef.intit).ToString,
                        .Nom = fgResult(idx, colDef.nom).ToString,
                        .Prenom = fgResult(idx, colDef.prenom).ToString,
                        .NbrPassagesTotal = fgResult(idx, colDef.nbrPassages).ToString,
                        .NbrArtTotal = fgResult(idx, colDef.nbrArt).ToString,
                        .MontantAchatTotal = fgResult(idx, colDef.montant).ToString,
                        .DateDernierAchat = IIf(fgResult(idx, colDef.dateDernierAchat) Is Nothing, "n/a", fgResult(idx, colDef.dateDernierAchat)),
                        .DateCreation = fgResult(idx, colDef.dateCrea).ToString,
                        .Observations = If(fgResult(idx, colDef.obs) Is Nothing, "", fgResult(idx, colDef.obs).ToString)
                    }
                    ' A non-empty return value is an error message for that row. It is collected
                    ' for the user, and the loop goes on.
                    Dim err = sUtil.AddMessageToBatch(mdat)
                    If err <> Nothing Then fmsg.AddLine(err, frmExtendedMessage.MessageLevel.msgError)
                Next

                ' When no message was accepted, the collected errors are shown with no cancel
                ' option and nothing is sent.
                If sUtil.IsBatchEmpty() Then
                    fmsg.Description = "Aucun SMS ne va être envoyé."
                    fmsg.AllowCancel = False
                    fmsg.ShowDialog()
                    Exit Sub
                End If

                ' The user first confirms a sample message built from the batch.
                If SyvozaMessage.Show("Voici un exemple de SMS que vous allez envoyer:",
                                        sUtil.GetSMSSample(), vbCrLf & "Confirmez-vous l'envoi ?",
                                      "Envoi de SMS", SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub

                ' When some rows produced errors, the error list is shown with the real message
                ' count and can be cancelled. Otherwise a simple yes/no confirmation is shown.
                If fmsg.HasMessage Then
                    fmsg.AllowCancel = True
                    fmsg.Description = $"Vous allez envoyer {sUtil.RealMessageCount} SMS" & vbCrLf & "Confirmez l'envoi"
                    If fmsg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
                Else
                    If SyvozaMessage.Show($"Vous allez envoyer {sUtil.RealMessageCount} SMS",
                                        "Confirmez-vous l'envoi ?",
                                        "Envoi de SMS", SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub
                End If

                d.Show("Envoi en cours ...")
                sUtil.SendSMSBatch()
                d.Hide()

                SyvozaMessage.Show("Messages envoyés", "Envoi de SMS", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
            End Using

        Catch t As Exception
            ' Any failure is rethrown wrapped with an SMS send error message, after the Finally
            ' block has released the forms.
            Throw New cTools.SyvozaException("Erreur d'envoi des SMS", t)
        Finally
            d.Hide()
            d.Dispose()
            ' The null-conditional calls cover exits or failures that happen before these forms
            ' are created.
            frm?.Dispose()
            fmsg?.Dispose()
        End Try


    End Sub

#End Region

#Region "Impression"
    Protected Overrides Sub PrepareHeaders()
        Dim ib = 0
        ' Row 0 of the header table is the store selector title in bold. Each active filter then
        ' takes the next row.
        headerTable = cp.PrepareHeaderTable()
        cp.AddTableText(headerTable, ib, 0, gMagSelector.Title, CGridPrinter.PrintStyleEnum.psBold, True)

        ' Ajout des champs sélectionnés
        For Each cFilter In lstFilterControls
            If cFilter.HasFilter Then
                ib += 1
                Dim txtFilt = cFilter.Text
                If cFilter.Name = ucFCA.Name OrElse cFilter.Name = ucFPassages.Name Then
                    ' The amount and visit filters get the purchase period appended only when the
                    ' period option is checked, which is when they filter on period values.
                    If chkFilterPeriode.Checked Then txtFilt += String.Format(My.Resources.TxtFormatEntreLe0EtLe1, ucDateAchats.StartDateStr, ucDateAchats.EndDateStr)
                End If
                headerTable.Cells(ib, 0).Text = txtFilt
            End If
        Next
        ' Ajout des champs des données de base
        If chkAnniv.Checked Then
            ib += 1
            headerTable.Cells(ib, 0).Text = chkAnniv.Text
        End If
        Dim txt As String = ""
        ' Index 0 of these combo boxes means no filter. The email, mobile and title texts are
        ' joined into one header row, which is added only if it is not empty.
        Select Case cbEmail.SelectedIndex
            Case 1 : txt += My.Resources.TxtAyantUnEmail
            Case 2 : txt += My.Resources.TxtSansEmail
        End Select
        Select Case cbMobile.SelectedIndex
            Case 1 : txt += My.Resources.TxtAvecUnNumeroDeMobile
            Case 2 : txt += My.Resources.TxtSansNumeroDeMobile
        End Select
        If CInt(cbIntitule.SelectedValue) <> 0 Then txt += My.Resources.TxtIntitule + cbIntitule.Text
        If txt.Length <> 0 Then
            ib += 1
            headerTable.Cells(ib, 0).Text = txt
        End If
    End Sub

    Private Sub PreparePrint()
        ' Adds every card shown in the grid to the card label print list, not only the checked
        ' ones.
        If dataRows = 0 Then Exit Sub
        For idx As Integer = firstDataRow To lastDataRow
            AddFidelPrint(CInt(fgResult(idx, colDef.numero)), EtiqPrintOpt.ipEtiqCartes)
        Next
        SyvozaMessage.Show(String.Format(My.Resources.TxtFormatCartesDeFidelitesOntEteAjouteesALaListeDImpressionDe, dataRows), My.Resources.TitleCartesDeFidelite, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
        ' The pending count is increased locally by the number of rows, without querying the
        ' stored procedure again.
        lblPrintCount.Value = CInt(lblPrintCount.Value) + dataRows
    End Sub

#End Region

#Region "Gestion événement Dialog"

    '-------------------------------
    Protected Sub CheckedChanged(sender As Object, e As EventArgs)
        ' Any filter change disables printing and SMS until EnableActionButtons(True) is called
        ' again.
        EnableActionButtons(False)
    End Sub

    Private Sub PassageOrCA(sender As Object, e As EventArgs) Handles ucFCA.CheckedChanged, ucFPassages.CheckedChanged
        ' The period option is enabled only while the amount or visit filter is active. Disabling
        ' it also unchecks it, which in turn disables the period date range.
        chkFilterPeriode.Enabled = ucFCA.HasFilter OrElse ucFPassages.HasFilter
        If Not (chkFilterPeriode.Enabled) Then chkFilterPeriode.Checked = False
    End Sub

    Private Sub chkFilterPeriode_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterPeriode.CheckedChanged
        EnableActionButtons(False)
        ucDateAchats.Enabled = chkFilterPeriode.Checked
    End Sub
    Private Sub chkAnniv_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnniv.CheckedChanged
        EnableActionButtons(False)
        ' Checking the birthday option opens the date dialog. Cancelling it unchecks the option
        ' again.
        If chkAnniv.Checked AndAlso Not EnterDateAnniv() Then chkAnniv.Checked = False
    End Sub

    Private Sub cbEmail_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbEmail.SelectedIndexChanged
        EnableActionButtons(False)
    End Sub

    Private Sub cbMobile_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbMobile.SelectedIndexChanged
        EnableActionButtons(False)
    End Sub

    Private Sub cbIntitule_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbIntitule.SelectedIndexChanged
        EnableActionButtons(False)
    End Sub

    Private Sub btPrintEtiq_Click(sender As Object, e As System.EventArgs) Handles btPrintEtiq.Click
        PreparePrint()
    End Sub

    Private Sub frmFidelRecherche_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' F7 acts like the label button only while that button is enabled. F6 shows the
        ' observations column, and SaveDialogOptions then remembers that it is visible.
        If e.KeyCode = Keys.F7 And btPrintEtiq.Enabled Then
            PreparePrint()
            e.Handled = True
        ElseIf e.KeyCode = Keys.F6 Then
            fgResult.Cols(colDef.obs).Visible = True
        End If

    End Sub
    Private Sub btSendSMS_Click(sender As Object, e As System.EventArgs) Handles btSendSMS.Click
        SendSMS()
    End Sub
    Private Sub btDeleteMobile_Click(sender As Object, e As System.EventArgs) Handles btDeleteMobile.Click
        CleanCheckedMobile()
    End Sub
    Private Sub btBonusFidel_Click(sender As Object, e As System.EventArgs) Handles btBonusFidel.Click
        BonusFidel()
    End Sub

    'Callback sur DataSet. Appelé au moment du fill.
    '--------------------
    Private Sub DSFidelRech_BeforeFill(sender As Object, e As C1.Data.FillEventArgs) Handles DSFidelRech.BeforeFill
        ' Runs during DSFidelRech.Fill, so the filters are built from the control state at that
        ' moment.
        AddFiltersToDataSet(e)
    End Sub

    Protected Overridable Sub AddFiltersToDataSet(e As C1.Data.FillEventArgs)
        If chkFilterPeriode.Checked Then
            ' The SQL field names for the visit and amount filters switch between period and total
            ' columns, matching the values FillGrid shows.
            ucFPassages.SQLFieldName = "nbrPassPer"
            ucFCA.SQLFieldName = "montantPer"
        Else
            ucFPassages.SQLFieldName = "nbrPassTot"
            ucFCA.SQLFieldName = "montantTot"
        End If

        For Each cFilter In lstFilterControls

            ' Each active filter control adds its own condition on the current view's table.
            If cFilter.HasFilter Then e.Filter.Add(New C1.Data.FilterCondition(DSFidelRech, currentDV.TableViewName, cFilter.GetFilter()))
        Next
        If chkAnniv.Checked Then
            ' A range that does not wrap uses two bounds. A range that wraps past year end, such
            ' as 1205 to 110, becomes one OR condition: moisNaiss >= 1205 or moisNaiss <= 110.
            If anniversaireDu <= anniversaireAu Then
                e.Filter.Add(New C1.Data.FilterCondition(DSFidelRech, currentDV.TableViewName, "moisNaiss >= " & anniversaireDu))
                e.Filter.Add(New C1.Data.FilterCondition(DSFidelRech, currentDV.TableViewName, "moisNaiss <= " & anniversaireAu))
            Else
                e.Filter.Add(New C1.Data.FilterCondition(DSFidelRech, currentDV.TableViewName, "moisNaiss >= " & anniversaireDu & " or moisNaiss <= " & anniversaireAu))
            End If
        End If

        Select Case cbEmail.SelectedIndex
            ' Index 1 keeps cards with a non-empty value and index 2 keeps cards with an empty or
            ' null value. The mobile combo works the same way.
            Case 1 : e.Filter.Add(New C1.Data.FilterCondition(DSFidelRech, currentDV.TableViewName, "email <> '' and email is not null"))
            Case 2 : e.Filter.Add(New C1.Data.FilterCondition(DSFidelRech, currentDV.TableViewName, "email = '' or email is null"))
        End Select
        Select Case cbMobile.SelectedIndex
            Case 1 : e.Filter.Add(New C1.Data.FilterCondition(DSFidelRech, currentDV.TableViewName, "mobile <> '' and mobile is not null"))
            Case 2 : e.Filter.Add(New C1.Data.FilterCondition(DSFidelRech, currentDV.TableViewName, "mobile = '' or mobile is null"))
        End Select
        Select Case cbOptinSMS.SelectedIndex
            ' The opt-in combo boxes filter on the stored opt-out flags, so index 1, opted in,
            ' tests for a flag value of 0.
            Case 1 : e.Filter.Add(New C1.Data.FilterCondition(DSFidelRech, currentDV.TableViewName, "isOptOut = 0"))
            Case 2 : e.Filter.Add(New C1.Data.FilterCondition(DSFidelRech, currentDV.TableViewName, "isOptOut = 1"))
        End Select
        Select Case cbOptinMail.SelectedIndex
            Case 1 : e.Filter.Add(New C1.Data.FilterCondition(DSFidelRech, currentDV.TableViewName, "isMailOptOut = 0"))
            Case 2 : e.Filter.Add(New C1.Data.FilterCondition(DSFidelRech, currentDV.TableViewName, "isMailOptOut = 1"))
        End Select
        ' A title value of 0 means no title filter.
        If CInt(cbIntitule.SelectedValue) <> 0 Then
            e.Filter.Add(New C1.Data.FilterCondition(DSFidelRech, currentDV.TableViewName, "intitule = " & CInt(cbIntitule.SelectedValue)))
        End If
    End Sub

#End Region


    Protected Overrides Sub LoadDialogOptions()
        MyBase.LoadDialogOptions()
        'Affichage option
        fgResult.Cols(colDef.obs).Visible = CBool(gDialogOptMgr.GetOption(Me, "ShowObs", "False"))
        gDialogOptMgr.GetOption(Me, chkDisplayLastMag, False)


    End Sub

    Protected Overrides Sub SaveDialogOptions()
        MyBase.SaveDialogOptions()
        'Affichage
        gDialogOptMgr.SetOption(Me, "ShowObs", fgResult.Cols(colDef.obs).Visible.ToString)
        gDialogOptMgr.SetOption(Me, chkDisplayLastMag)
    End Sub


End Class
