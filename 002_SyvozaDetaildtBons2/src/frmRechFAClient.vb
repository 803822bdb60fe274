' Searches client invoices and credit notes and lists them in a grid, where the user can act on
' checked rows: record payments, print, export to a single PDF, e-mail invoices and send payment
' reminders. A search runs in order: PreProcessSearch, then the BeforeFill handler, which builds
' filters, then FillGrid, which fills both data views and calls FilldvGrid once per view, then
' ComputeTotal. FilldvGrid adds to the running HT and PAExp totals that ComputeTotal and
' PostPrintGrid read later. Columns are addressed through colDef. The four mail and reminder texts
' live in fields that the dialog-option methods save and reload.
Imports Syvoza.slBase
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slConnect

Public Class frmRechFAClient
    Inherits frmRechBonClient

    ''' <summary>
    ''' Each value is a grid column index, so the order must match myColList entry for entry. Some
    ''' code uses raw indexes: 0 is sel, 2 is numero and 3 is id.
    ''' </summary>
    Public Enum colDef
        sel
        nomClient
        numero
        id
        PAExp
        dateFact
        MntFact
        MntAvoir
        MntHT
        marge
        withEch
        etat
        reglement
        soldeReglement
        libre
        idClient
        mailClient
        type
        qte
        modeRegl
        idModeRegl
        dateEch
        montantEch
        nbrRelances
        derniereRelance
        lastCol
    End Enum

    ''' <summary>
    ''' Column layout handed to the base grid through ColList. The hidden columns (idFact, idClient,
    ''' type, idModeRegl, Nbr relances) carry data that the actions read back from a row.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc)(New cGridColDesc() _
        {New cGridColDesc("Sel", cGridColDesc.gridColType.ckType, 4), _
         New cGridColDesc("Client", cGridColDesc.gridColType.strType), _
         New cGridColDesc("Numéro", cGridColDesc.gridColType.strType), _
         New cGridColDesc("idFact", cGridColDesc.gridColType.hideType, 1), _
         New cGridColDesc("PAExp", cGridColDesc.gridColType.moneyType, 3), _
         New cGridColDesc("Date", cGridColDesc.gridColType.dateType), _
         New cGridColDesc("Mt. Fact.", cGridColDesc.gridColType.moneyType, 2), _
         New cGridColDesc("Mt. Avoir", cGridColDesc.gridColType.moneyType, 2), _
         New cGridColDesc("Mt. HT", cGridColDesc.gridColType.moneyType, 2), _
         New cGridColDesc("Marge", cGridColDesc.gridColType.ratioType, 1), _
         New cGridColDesc("Ech.", cGridColDesc.gridColType.withEchType), _
         New cGridColDesc("Etat", cGridColDesc.gridColType.strType), _
         New cGridColDesc("Réglé", cGridColDesc.gridColType.moneyType, 2), _
         New cGridColDesc("Solde", cGridColDesc.gridColType.moneyType, 2), _
         New cGridColDesc("Libre", cGridColDesc.gridColType.withEchType), _
         New cGridColDesc("idClient", cGridColDesc.gridColType.hideType, 1), _
         New cGridColDesc("mailClient", cGridColDesc.gridColType.strType, 1), _
         New cGridColDesc("type", cGridColDesc.gridColType.hideType, 1), _
         New cGridColDesc("Qte", cGridColDesc.gridColType.intType, 3), _
         New cGridColDesc("Mode Regl.", cGridColDesc.gridColType.strType), _
         New cGridColDesc("id Mode Regl.", cGridColDesc.gridColType.hideType, 1), _
         New cGridColDesc("Date ech.", cGridColDesc.gridColType.dateTimeType, 1), _
         New cGridColDesc("Montant", cGridColDesc.gridColType.moneyType, 3), _
         New cGridColDesc("Nbr relances", cGridColDesc.gridColType.hideType, 1), _
         New cGridColDesc("Dernière relance", cGridColDesc.gridColType.dateTimeType, 1)})

    ''' <summary>
    ''' Running totals across both data views. FillGrid resets them and FilldvGrid adds to them with
    ''' the invoice or credit-note sign, so they hold net values.
    ''' </summary>
    Private totalPAExp, totalMontantHT As Double

    ''' <summary>
    ''' Maps each payment-mode id to its name, plus the entry -1 for "&lt;Tous&gt;". FilldvGrid uses
    ''' it to show each row's mode name.
    ''' </summary>
    Private lstModesRegl As Dictionary(Of Integer, String)

    ''' <summary>
    ''' State filter choices. The -1 of "&lt;Tous&gt;" tells the BeforeFill handler to add no state
    ''' filter.
    ''' </summary>
    Private listEtatFactureClient As ListItem() = { _
            New ListItem("<Tous>", -1), _
            New ListItem("Non réglée", EtatFactureClient.Impayee), _
            New ListItem("Réglée", EtatFactureClient.Payee), _
            New ListItem("En portefeuille", EtatFactureClient.EnPortefeuille)}

    ''' <summary>
    ''' Subject and body for invoice mails. They start empty, LoadDialogOptions sets them and
    ''' SaveDialogOptions persists them.
    ''' </summary>
    Private _defaultMailSubject As String = "", _defaultMailMessage As String = ""
    ''' <summary>
    ''' Reminder subject and body. SendRelanceSelection overwrites them with what the user confirms,
    ''' so the last text entered is offered again next time.
    ''' </summary>
    Private _defaultRelanceSubject As String = "", _defaultRelanceMessage As String = ""

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        ' The combined type makes the base search cover both credit notes and client invoices.
        typeBon = TypeBon.Avoir + TypeBon.FactureClient

        fgAllowEdit = True

        ' The base class builds its balance from these columns, adding invoice amounts and
        ' subtracting credit-note amounts. The total label goes in the date column.
        soldeColPlus = colDef.MntFact
        soldeColMoins = colDef.MntAvoir
        totalLabelCol = colDef.dateFact

        cbEtat.DisplayMember = "Value"
        cbEtat.ValueMember = "ID"
        cbEtat.DataSource = listEtatFactureClient

        ' Payment modes are read once per form instance, so a mode added while the form is open
        ' appears only in the next instance.
        Using dc As New dcReglementDataContext(gDBConfigMgr.cxString)
            lstModesRegl = dc.ModeReglClients.Select(Function(m) New With {.nom = m.nom, .id = m.id}).ToDictionary(Function(x) x.id, Function(y) y.nom)
        End Using

        ' -1 never occurs as a database id, so it safely marks "all modes". The BeforeFill handler
        ' skips the mode filter for it.
        lstModesRegl.Add(-1, "<Tous>")

        ' The list is sorted by name, so "<Tous>" sits wherever its text sorts. SelectedValue -1
        ' still makes it the default.
        cbModeRegl.DataSource = New BindingSource(lstModesRegl.OrderBy(Function(x) x.Value).ToList(), Nothing)
        cbModeRegl.DisplayMember = "Value"
        cbModeRegl.ValueMember = "Key"
        cbModeRegl.SelectedValue = -1

        tbObs.Visible = False
        lblObs.Visible = False

        ' Set last so the base class receives the full column layout.
        ColList = myColList

    End Sub

    ''' <summary>
    ''' Adds the split button to the set of buttons the base enables and disables together.
    ''' </summary>
    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)

        MyBase.EnableActionButtons(enable)

        btSelectionSplit.Enabled = enable

    End Sub

    ''' <summary>
    ''' Shadows the base ShowDialog so the invoice-search icon is set before the form shows.
    ''' </summary>
    Public Overloads Function ShowDialog() As DialogResult
        SetIcon(My.Resources.Fact_Rech_16)
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Sub InitializeDialog()

        ' The CA checkbox exists only for users allowed to see purchase prices. It starts
        ' unchecked with the CA panel hidden, and DisplayCAInfo applies the same check again.
        chkDisplayCA.Visible = CanViewPA()
        chkDisplayCA.Checked = False
        pnlCA.Visible = False

        Dim lstAgent As List(Of EClient.Agent)
        Using dc As New dcClientDataContext(gDBConfigMgr.cxString)
            ' Agents sorted by name, with an "<Tous>" entry of id -1 put first. The BeforeFill
            ' handler reads -1 as no agent filter.
            lstAgent = dc.Agent.OrderBy(Function(a) a.nom).ToList
            lstAgent.Insert(0, New EClient.Agent With {.id = -1, .nom = "<Tous>"})

        End Using

        cbAgent.DisplayMember = "nom"
        cbAgent.ValueMember = "id"
        cbAgent.DataSource = lstAgent

        ' The base initialisation runs after the agent combo is bound, so anything the base does
        ' with the combos finds them filled.
        MyBase.InitializeDialog()

    End Sub

    Protected Overrides Sub PostInitializeDialog()

        MyBase.PostInitializeDialog()

    End Sub
    Protected Overrides Function PreProcessSearch() As Boolean

        ' The due-date and due-amount columns are shown only when the search is filtered by due
        ' date. SendRelanceSelection depends on that filter too.
        fgResult.Cols(colDef.dateEch).Visible = chkFilterEch.Checked
        fgResult.Cols(colDef.montantEch).Visible = chkFilterEch.Checked

        Return MyBase.PreProcessSearch()

    End Function

    ''' <summary>
    ''' Resets the totals, fills the two data views (regular and free-form invoices) through the
    ''' BeforeFill filters, then appends each view to the grid. It returns the total row count, and
    ''' 0 leaves the grid untouched.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer

        totalPAExp = 0
        totalMontantHT = 0

        BeginDatabaseSearch()
        DSRechFactureClient.Clear()

        DSRechFactureClient.Fill()

        EndDatabaseSearch()

        If dvFactureClient.Count + dvFactureClientLibre.Count = 0 Then Return 0

        FilldvGrid(dvFactureClient)
        FilldvGrid(dvFactureClientLibre)

        ' Rows from the two views are appended one after the other, so sorting by date then number
        ' merges them into one chronological list.
        fgResult.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, colDef.dateFact, colDef.numero)

        Return dvFactureClient.Count + dvFactureClientLibre.Count

    End Function

    ''' <summary>
    ''' Turns each data-view row into a grid row. It derives signed amounts, margin, paid amount,
    ''' balance and a state letter, and adds to the running totals. One LINQ context is opened for
    ''' the whole loop to look up partial payments, and it is disposed at the end.
    ''' </summary>
    Private Sub FilldvGrid(ByVal dv As C1.Data.C1DataView)

        Dim numBon As Integer = 1

        Dim processedInvoice As New List(Of Integer)

        Dim dc As New dcReglementDataContext(gDBConfigMgr.cxString)

        For i As Integer = 0 To dv.Count - 1
            StepProgressBar(i / dv.Count)

            Dim dr As C1.Data.C1DataRow = dv(i)

            Dim idFact As Integer = dr("id")
            ' The view can return one invoice id on several rows, one per due date. Without the
            ' due-date filter only the first row per invoice is kept. With the filter every
            ' due-date row is shown, each with its own dateEch and montantEch.
            If chkFilterEch.Checked = False And processedInvoice.Contains(idFact) Then Continue For

            processedInvoice.Add(idFact)

            Dim row As C1.Win.C1FlexGrid.Row = fgResult.Rows.Add()

            ' A qtt of -1 marks a regular invoice, and any other value marks a free-form one.
            ' Free-form rows get no PAExp or margin below.
            Dim isFactureLibre As Boolean = dr("qtt") <> -1

            row(colDef.sel) = False
            row(colDef.id) = idFact
            row(colDef.numero) = dr("numero")
            row(colDef.dateFact) = dr("dateFact")
            row(colDef.nomClient) = dr("nomDest")
            row(colDef.type) = dr("type")
            ' If modeRegl is null or not in lstModesRegl, the exception is swallowed and both mode
            ' cells stay empty. The other cells are still filled.
            Try
                row(colDef.modeRegl) = lstModesRegl(CInt(dr("modeRegl")))
                row(colDef.idModeRegl) = dr("modeRegl")
            Catch
            End Try
            row(colDef.dateEch) = dr("dateEch")
            row(colDef.montantEch) = dr("montantEch")

            Dim paExp As Double = CDbl(dr("totalPAExpediteur"))
            Dim montantFact As Double = CDbl(dr("montant"))
            Dim montantHT As Double = CDbl(dr("montantHT"))

            Dim sign As Integer

            ' Invoices fill the invoice column with sign +1. Anything else is a credit note, which
            ' fills the credit column with sign -1. The derived columns and totals use that sign,
            ' so a credit note of HT 100 adds -100 to totalMontantHT.
            If CInt(dr("type")) = TypeFact.FactureClient Then
                row(colDef.MntFact) = montantFact
                sign = 1
            Else
                row(colDef.MntAvoir) = montantFact
                sign = -1
            End If

            row(colDef.MntHT) = montantHT * sign
            If Not isFactureLibre Then
                row(colDef.PAExp) = paExp * sign
                ' Margin is HT divided by purchase cost, and it is unsigned. For example, HT 150
                ' over PAExp 100 gives 1.5. A cost of 0 gives 0 rather than a division error.
                row(colDef.marge) = CMoney(If(paExp = 0, 0, CMoney(montantHT / paExp)))
            End If

            totalMontantHT += montantHT * sign
            totalPAExp += paExp * sign

            ' A paid invoice counts as fully settled, so its balance is 0 and no allocations are
            ' read. Otherwise the allocated payments are summed. For example, an invoice of 500
            ' with 200 allocated shows 200 paid and a balance of 300, or -300 for a credit note.
            If CByte(dr("etat")) = EtatFactureClient.Payee Then
                row(colDef.reglement) = montantFact * sign
                row(colDef.soldeReglement) = 0
            Else
                ' No allocation yet: the sum over no row is NULL, read as 0.
                Dim reglementMontant As Double = If(dc.Regl_Facts.Where(Function(x) x.idFact = idFact).Sum(Function(x) CType(x.montant, Double?)), 0)
                row(colDef.reglement) = reglementMontant
                row(colDef.soldeReglement) = (montantFact - reglementMontant) * sign
            End If

            row(colDef.idClient) = dr("idDest")
            row(colDef.mailClient) = dr("emailFacturation")
            row(colDef.qte) = dr("quantite")
            row(colDef.withEch) = dr("ech")
            row(colDef.libre) = isFactureLibre

            ' The state becomes a letter: N for unpaid, R for paid, P for in portfolio.
            ' SendRelanceSelection tests for "N".
            Select Case CType(CByte(dr("etat")), EtatFactureClient)
                Case EtatFactureClient.Impayee
                    row(colDef.etat) = "N"
                Case EtatFactureClient.Payee
                    row(colDef.etat) = "R"
                Case EtatFactureClient.EnPortefeuille
                    row(colDef.etat) = "P"
            End Select

            row(colDef.nbrRelances) = dr("nbrRelances")
            row(colDef.derniereRelance) = dr("dateDerniereRelance")

        Next

        dc.Dispose()
    End Sub

    ''' <summary>
    ''' After the base totals, sets the overall margin from the signed totals and shows HT and gain
    ''' (HT minus cost). It then lowers the displayed balance by the payment money not yet allocated
    ''' to any invoice, limited to the selected clients when not all clients are selected.
    ''' </summary>
    Protected Overrides Sub ComputeTotal()

        MyBase.ComputeTotal()

        ' The total-row margin is the ratio of the totals, not the sum of row margins. For
        ' example, HT 1500 over cost 1000 gives 1.5.
        fgResult(totalRow, colDef.marge) = CType(If(totalPAExp = 0, 0, totalMontantHT / totalPAExp), Double)
        lblSoldeHT.Text = String.Format("Montant H.T.: {0:C} ", totalMontantHT)
        lblGain.Text = String.Format("Gain: {0:C} ", totalMontantHT - totalPAExp)
        ' The starting point is the balance total the base placed in the total row's balance
        ' column. The tooltip is cleared so it shows only when unallocated payments change that
        ' figure.
        lblSolde.Value = CDbl(fgResult(totalRow, colDef.soldeReglement))

        tTip.SetToolTip(lblSolde, "")

        Using dc As New dcReglementDataContext(gDBConfigMgr.cxString)

            ' This left-joins payments to their invoice allocations, giving each payment with its
            ' allocated total, or 0 when it has none. One tuple is produced per allocation, and
            ' Distinct collapses them. Example: a payment of 300 allocated 100 and 50 yields
            ' (payment id, client, 300, 150).
            Dim pays = (From r In dc.Reglement
                        Group Join f In dc.Regl_Facts
                        On r.id Equals f.idRegl
                        Into reglFact = Group
                        From f In reglFact.DefaultIfEmpty()
                        Select idRegl = r.id, idClient = r.idClient, montant = r.montant, paid = If(f Is Nothing, 0, reglFact.Sum(Function(x) x.montant))).Distinct

            ' With a partial client selection, only payments of the selected client ids are kept.
            ' Their ids are read from each selected element's "id" item.
            If Not gClientSelector.AllElemSelected Then
                Dim selIdClient = New List(Of Integer)

                For i As Integer = 0 To gClientSelector.SelectedElemList().Count - 1
                    selIdClient.Add(gClientSelector.SelectedElemList()(i).Item("id"))
                Next

                pays = pays.Where(Function(r) selIdClient.Contains(r.idClient))

            End If

            ' A nonzero count converts to True. The unallocated amount is total paid minus total
            ' allocated. For example, payments of 300 with 150 allocated turn a balance of 1000
            ' into 850.
            If pays.Count Then
                Dim reglementMontant = pays.Sum(Function(r) r.montant) - pays.Sum(Function(r) r.paid)
                tTip.SetToolTip(lblSolde, String.Format("Inclus le solde des règlements: {0:c}", reglementMontant))
                lblSolde.Value = CDbl(lblSolde.Value) - reglementMontant
            End If

        End Using

    End Sub

    ''' <summary>
    ''' In tree mode, group node rows are ignored. Otherwise the matching detail form opens,
    ''' free-form or regular, and an OK result re-runs the search so edits show in the grid.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)

        If Not isTreeMode OrElse Not gridRow.IsNode Then
            If gridRow(colDef.libre) Then
                Using frm As New FrmDetailFaLibre
                    If frm.ShowDialog(CInt(gridRow(colDef.id)), slBaseGrid.defs.AutoPrintMode.None) = DialogResult.OK Then ProcessStartSearch()
                End Using
            Else
                Using frm As New FrmDetailFa
                    If frm.ShowDialog(CInt(gridRow(colDef.id)), slBaseGrid.defs.AutoPrintMode.None) = DialogResult.OK Then ProcessStartSearch()
                End Using
            End If
        End If

    End Sub

    ''' <summary>
    ''' The logged amount comes from the invoice column, or from the credit column when the invoice
    ''' column is empty. Only one of the two is ever filled per row.
    ''' </summary>
    Protected Overrides Sub WriteDeleteLog(ByVal row As Integer)

        Dim r As C1.Win.C1FlexGrid.Row = fgResult.Rows(row)

        Dim montant As Double

        If r(colDef.MntFact) Is Nothing Then
            montant = r(colDef.MntAvoir)
        Else
            montant = r(colDef.MntFact)
        End If

        LogOperation(gIdDepot, _
                     String.Format("Effacement {0} N°{1} du {2:dd/MM/yy} ({3})", CV.TypeBonText(CType(CInt(r(colDef.type)), TypeFact)), r(colDef.numero), r(colDef.dateFact), r(colDef.nomClient)), _
                      montant, r(colDef.qte), TypeOperation.Supprimer, r(colDef.id), False, False)

    End Sub

    ''' <summary>
    ''' After the base groups rows, each node's margin is recomputed as its HT cell over its PAExp
    ''' cell, 0 when PAExp is 0, the same way ComputeTotal handles the total row.
    ''' </summary>
    Protected Overrides Sub ChangeGrouping()

        MyBase.ChangeGrouping()

        If chkGroup.Checked Then

            For i As Integer = firstDataRow To lastDataRow

                If fgResult.Rows(i).IsNode Then
                    fgResult(i, colDef.marge) = CMoney(If(CDbl(fgResult(i, colDef.PAExp)) = 0, 0, CDbl(fgResult(i, colDef.MntHT)) / CDbl(fgResult(i, colDef.PAExp))))
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' The CA panel and margin column appear only if asked for and the user may view purchase
    ''' prices.
    ''' </summary>
    Private Sub DisplayCAInfo(ByVal show As Boolean)

        pnlCA.Visible = show AndAlso CanViewPA()
        fgResult.Cols(colDef.marge).Visible = show AndAlso CanViewPA()

    End Sub

    ''' <summary>
    ''' Creates one payment per distinct checked invoice for that row's due amount, client, payment
    ''' mode and due date, and links it to the invoice. All inserts are committed in a single
    ''' SubmitChanges, then the search is refreshed.
    ''' </summary>
    Private Sub GenerateReglement()

        If Not HasRowChecked() Then
            SyvozaMessage.Show("Vous devez au moins sélectionner un bon.", "Règlements")
            Exit Sub
        End If

        Dim reglementDone As New List(Of Integer)
        Dim nbrReglCreated As Integer = 0

        Using dc As New dcReglementDataContext(gDBConfigMgr.cxString)

            For Each gridRow As C1.Win.C1FlexGrid.Row In CheckedRows()
                Dim idFact As Integer = gridRow(colDef.id)
                ' If several due-date rows of the same invoice are checked, only the first one
                ' creates a payment.
                If reglementDone.Contains(idFact) Then Continue For

                reglementDone.Add(idFact)

                Dim newRegl As New ERegl.Reglement
                newRegl.dateSaisie = Now.Date

                newRegl.idClient = gridRow(colDef.idClient)
                newRegl.montant = gridRow(colDef.montantEch)
                newRegl.idModeRegl = gridRow(colDef.idModeRegl)
                newRegl.dateEncaissement = gridRow(colDef.dateEch)

                newRegl.Regl_Fact.Add(New ERegl.Regl_Fact With {.idFact = idFact, _
                                                                .montant = gridRow(colDef.montantEch)})

                dc.Reglement.InsertOnSubmit(newRegl)

                nbrReglCreated += 1

                ' The invoice is marked paid only when this due amount equals the row's whole
                ' remaining balance, compared as Decimal. For example, a balance of 200 paid by a
                ' due amount of 200 settles it, while 100 leaves it unpaid. gridRow(3) is the id
                ' column.
                If CDec(gridRow(colDef.montantEch)) = CDec(gridRow(colDef.soldeReglement)) Then
                    dc.FactureAvoirs.First(Function(x) x.id = gridRow(3)).etat = EtatFactureClient.Payee
                End If

            Next

            dc.SubmitChanges()

        End Using

        SyvozaMessage.Show(String.Format("{0} règlements ont été créés", nbrReglCreated), "Règlements")

        ProcessStartSearch()

    End Sub

    ''' <summary>
    ''' Renders each checked invoice to a PDF named after client and number under the Data folder
    ''' next to the executable. The files are grouped by the row's mail address, and one call sends
    ''' every group with the saved default subject and body.
    ''' </summary>
    Private Sub SendMailSelection()

        Dim m As New Dictionary(Of String, List(Of String))

        For Each gridRow As C1.Win.C1FlexGrid.Row In CheckedRows()

            Dim outputFile As String = String.Format("{0}\Data\{1}_{2}.pdf", Application.StartupPath, gridRow(colDef.nomClient), gridRow(colDef.numero))
            Dim mail As String = gridRow(colDef.mailClient).ToString()

            ' Invoices of the same address are collected together so each address gets one mail
            ' with all its files.
            If m.ContainsKey(mail) Then
                m.Item(mail).Add(outputFile)
            Else
                m.Add(mail, New List(Of String)(New String() {outputFile}))
            End If

            If gridRow(colDef.libre) Then

                Using frm As New FrmDetailFaLibre
                    frm.OutputFile = outputFile
                    frm.SkipPrintOpt = True
                    ' PrintoutNoDialog makes the detail form print straight to OutputFile without
                    ' user interaction. Free-form invoices also skip the print-options step.
                    frm.ShowDialog(gridRow(colDef.id), slBaseGrid.defs.AutoPrintMode.PrintoutNoDialog)
                End Using

            Else

                Using frm As New FrmDetailFa
                    frm.LastPrintFactOptions = FrmPrintFactOptions.PrintFactOption.Model
                    frm.OutputFile = outputFile
                    frm.ShowDialog(CInt(gridRow(colDef.id)), slBaseGrid.defs.AutoPrintMode.PrintoutNoDialog)
                End Using

            End If

        Next

        Dim retVal As String
        retVal = cMailSend.SendMailsWithAttachements(m, _defaultMailSubject, _defaultMailMessage)

        ' Nothing means no sending result to report. An empty string means every mail succeeded,
        ' and any other text lists the errors.
        If retVal IsNot Nothing Then

            If retVal.Length = 0 Then
                SyvozaMessage.Show("Les factures ont été envoyées avec succès", "Envoi des factures", SyvozaMessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
            Else
                Using frm As New frmExtendedMessage
                    frm.AddLine(retVal, frmExtendedMessage.MessageLevel.Err)
                    frm.ShowDialog("Envoi des factures", "Erreur lors de l'envoi de factures")
                End Using
            End If

        End If

    End Sub

    ''' <summary>
    ''' Prints checked invoices one by one. The print options chosen for a regular invoice are
    ''' passed to the next one, so the user picks them once. Cancelling those options stops the rest
    ''' of the batch.
    ''' </summary>
    Private Sub PrintSelection()

        Dim lastOption As FrmPrintFactOptions.PrintFactOption = FrmPrintFactOptions.PrintFactOption.CancelPrint

        For Each gridRow As C1.Win.C1FlexGrid.Row In CheckedRows()

            If gridRow(colDef.libre) Then

                Using frm As New FrmDetailFaLibre
                    frm.SkipPrintOpt = True
                    frm.ShowDialog(gridRow(colDef.id), slBaseGrid.defs.AutoPrintMode.PrintoutDialog)
                End Using

            Else

                Using frm As New FrmDetailFa
                    frm.LastPrintFactOptions = lastOption
                    frm.ShowDialog(CInt(gridRow(colDef.id)), slBaseGrid.defs.AutoPrintMode.PrintoutDialog)
                    lastOption = frm.LastPrintFactOptions

                    ' Only regular invoices can stop the loop, because free-form ones skip the
                    ' options step.
                    If lastOption = FrmPrintFactOptions.PrintFactOption.CancelPrint Then Exit Sub

                End Using

            End If

        Next

    End Sub

    ''' <summary>
    ''' Sends one HTML reminder mail per distinct address among checked rows. It needs the due-date
    ''' filter because it reads dateEch and montantEch. Invoices whose mail failed or whose address
    ''' was invalid are left out of the reminder update done at the end.
    ''' </summary>
    Private Sub SendRelanceSelection()

        If Not chkFilterEch.Checked Then
            SyvozaMessage.Show("Vous devez filtrer par échéance afin de faire apparaître les dates d'échéances", "Relances factures clients")
            Exit Sub
        End If

        If CountCheckedRows() = 0 Then
            SyvozaMessage.Show("Vous devez cocher au moins une facture", "Relances factures clients")
            Exit Sub
        End If

        For Each gridRow As C1.Win.C1FlexGrid.Row In CheckedRows()

            ' One non-unpaid row is enough to ask for confirmation. "No" cancels everything, and
            ' "Yes" skips checking the other rows.
            If CStr(gridRow(colDef.etat)) <> "N" Then

                If SyvozaMessage.Show("Il y a au moins une facture réglée parmi les factures sélectionnées.", _
                "Êtes-vous sur de vouloir effectuer une relance ?", _
                "Relance facture", SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub

                Exit For

            End If

        Next

        Using frm As New slCommun.frmMailContent
            frm.Instructions = "Si dans le corps du message vous ajoutez [tableau], le tableau des échéances sera placé à cet endroit"
            frm.Subject = _defaultRelanceSubject
            frm.Message = _defaultRelanceMessage

            ' The user edits the reminder text. Cancel aborts before any mail is sent, and
            ' otherwise the edited text becomes the new default.
            If frm.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub

            _defaultRelanceSubject = frm.Subject
            _defaultRelanceMessage = frm.Message

        End Using

        ' Grid row indexes grouped by mail address. The indexes stay valid because the grid is not
        ' refreshed during sending.
        Dim m As New Dictionary(Of String, List(Of Integer))

        Dim invoiceToCheck As New List(Of Integer)

        For Each gridRow As C1.Win.C1FlexGrid.Row In CheckedRows()

            Dim mail As String = gridRow(colDef.mailClient).ToString()

            If m.ContainsKey(mail) Then
                m.Item(mail).Add(gridRow.Index)
            Else
                m.Add(mail, New List(Of Integer)(New Integer() {gridRow.Index}))
            End If

            Dim idFact As Integer = gridRow(colDef.id)

            If Not invoiceToCheck.Contains(idFact) Then invoiceToCheck.Add(idFact)

        Next

        Dim retVal As String = ""
        Dim subLogged As Boolean

        For Each mail As String In m.Keys

            ' The client name shown in error messages comes from the first row of each address.
            Dim firstItem As Integer = m(mail).First

            Dim nomClient As String = CStr(fgResult(firstItem, colDef.nomClient))

            subLogged = False

            If Not Syvoza.slTools.cTools.IsEmail(mail) Then

                retVal &= String.Format("Envoi du mail à {0} : mail invalide ({1})", nomClient, mail) & vbCrLf

                subLogged = True

            Else

                Dim msgToSent As String

                ' Only when the body contains [tableau] is an HTML block built, one entry per row
                ' of this address. Otherwise the body is sent as typed.
                If _defaultRelanceMessage.Contains("[tableau]") Then

                    Dim factContent As New Text.StringBuilder

                    For Each rowIdx As Integer In m(mail)

                        Dim gridRow As C1.Win.C1FlexGrid.Row = fgResult.Rows(rowIdx)

                        ' Days past the due date. For example, due on the 1st and sent on the 11th
                        ' gives 10, and a date not yet due gives a negative count.
                        Dim ecartFacturation As Integer = (Now.Date - CDate(gridRow(colDef.dateEch))).Days

                        ' A negative HT means a credit note, so the heading reads Avoir instead of
                        ' Facture.
                        If CDbl(gridRow(colDef.MntHT)) >= 0 Then
                            factContent.AppendLine(String.Format("<u>Facture {0} N° {1} du {2:d}</u>:", gridRow(colDef.nomClient), gridRow(colDef.numero), gridRow(colDef.dateFact)))
                        Else
                            factContent.AppendLine(String.Format("<u>Avoir {0} N° {1} du {2:d}</u>:", gridRow(colDef.nomClient), gridRow(colDef.numero), gridRow(colDef.dateFact)))
                        End If

                        factContent.AppendLine(String.Format("&nbsp;&nbsp;Échue le {0:d} ({1} jours)", gridRow(colDef.dateEch), ecartFacturation))
                        factContent.AppendLine(String.Format("&nbsp;&nbsp;Montant TTC: <b>{0:c}</b>", gridRow(colDef.montantEch)))
                        factContent.AppendLine()

                    Next

                    ' CRLFs, including those AppendLine added in the table, become <br> after the
                    ' insertion, so the whole body renders as HTML line breaks.
                    msgToSent = _defaultRelanceMessage.Replace("[tableau]", factContent.ToString).Replace(vbCrLf, "<br>")

                Else

                    msgToSent = _defaultRelanceMessage

                End If

                Dim e As Exception = cMailSend.SendMail(mail, _defaultRelanceSubject, msgToSent, Nothing, "", True)

                If e IsNot Nothing Then
                    retVal &= String.Format("Envoi du mail à {0} échoué:", nomClient) & vbCrLf
                    retVal &= e.Message & vbCrLf
                    subLogged = True
                End If

            End If

            ' Invoices of an address that failed are removed from the update list, so only
            ' reminders actually sent are recorded.
            If subLogged Then

                For Each rowIdx As Integer In m(mail)

                    Dim idFact As Integer = fgResult(rowIdx, colDef.id)

                    If invoiceToCheck.Contains(idFact) Then
                        invoiceToCheck.Remove(idFact)
                    End If

                Next

            End If

        Next

        If retVal.Length = 0 Then
            SyvozaMessage.Show("Les relances ont été envoyées avec succès", "Envoi des relances", SyvozaMessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
        Else
            Using frm As New frmExtendedMessage
                frm.AddLine(retVal, frmExtendedMessage.MessageLevel.Err)
                frm.ShowDialog("Envoi des relances", "Erreur lors de l'envoi de relances")
            End Using

        End If

        Using dc As New dcReglementDataContext(gDBConfigMgr.cxString)

            ' Calls UpdateFactRelance once for each invoice whose reminder was sent. It runs after
            ' the result message, whether sending succeeded or not.
            For Each idFact As Integer In invoiceToCheck

                dc.UpdateFactRelance(idFact)

            Next

        End Using

    End Sub

#Region "Rapport PDF"
    Protected Overrides Function GetTextReportHeader() As String
        Return "Liste des factures et avoirs clients"
    End Function

    ''' <summary>
    ''' When CA info is shown, a header table with total quantity, HT, margin and gain is prepared
    ''' before the base prints the grid.
    ''' </summary>
    Protected Overrides Sub PostPrintGrid()

        If chkDisplayCA.Checked Then

            infoTable = cp.PrepareHeaderTable
            infoTable.Cells(0, 0).Text = "Quantité: " & CInt(fgResult(totalRow, colDef.qte))
            infoTable.Cells(1, 0).Text = lblSoldeHT.Text
            infoTable.Cells(0, 1).Text = "Marge: " & CMoney(fgResult(totalRow, colDef.marge))
            infoTable.Cells(1, 1).Text = lblGain.Text

        End If

        MyBase.PostPrintGrid()

    End Sub

#End Region
    Private Sub chkDisplayCA_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDisplayCA.CheckedChanged

        DisplayCAInfo(chkDisplayCA.Checked)

    End Sub

    Private Sub chkDisplayRelance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayRelance.CheckedChanged

        fgResult.Cols(colDef.nbrRelances).Visible = chkDisplayRelance.Checked
        fgResult.Cols(colDef.derniereRelance).Visible = chkDisplayRelance.Checked

    End Sub

    Private Sub chkFilterEch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFilterEch.CheckedChanged

        UcDateEcheance.Enabled = chkFilterEch.Checked

    End Sub

    Private Sub cbModeRegl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbModeRegl.SelectedIndexChanged

        EnableActionButtons(False)

    End Sub

    Private Sub btGenerateReglement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btGenerateReglement.Click

        GenerateReglement()

    End Sub

    Private Sub btSendMailSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSendMailSelection.Click

        SendMailSelection()

    End Sub

    Private Sub btSendRelanceSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSendRelanceSelection.Click

        SendRelanceSelection()

    End Sub


    Private Sub btPrintSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPrintSelection.Click

        PrintSelection()

    End Sub

    ''' <summary>
    ''' Renders each checked invoice to a temporary PDF chosen by the detail form and merges them in
    ''' grid order into the chosen file. Every temporary file is deleted in the Finally block,
    ''' whether merging succeeds, fails or is cancelled.
    ''' </summary>
    Private Sub ExportSelectionToPdf()

        Dim nbrElemSelected As Integer = CountCheckedRows()

        If nbrElemSelected = 0 Then
            SyvozaMessage.Show("Vous devez au moins sélectionner un bons.", "Exportation de bons")
            Exit Sub
        End If

        Dim outputFile As String = Syvoza.slTools.cTools.GetSaveFileName("Fichier PDF (*.pdf)|*.pdf", "Fichier de destination")

        If outputFile Is Nothing Then Exit Sub

        Dim lstPdf As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim idx As String = ""

        Dim nbrElemProcessed As Integer = 0

        Dim msg As New slTools.frmStatus

        Try
            For row As Integer = firstDataRow To lastDataRow

                ' Column 0 is the selection checkbox.
                If CBool(fgResult(row, 0)) Then

                    nbrElemProcessed += 1

                    Dim outputPDFFile As String

                    If CBool(fgResult(row, colDef.libre)) Then

                        Using frm As New FrmDetailFaLibre
                            frm.SkipPrintOpt = True
                            frm.OutputFile = Nothing
                            frm.ShowDialog(CInt(fgResult(row, colDef.id)), slBaseGrid.defs.AutoPrintMode.PrintoutNoDialog)
                            ' Cancelling a render leaves the method at once. The files made so far
                            ' are still deleted by the Finally block, and no merged file is
                            ' written.
                            If frm.PrintCanceled Then Exit Sub
                            outputPDFFile = frm.OutputFile
                        End Using

                    Else
                        Using frm As New FrmDetailFa
                            frm.LastPrintFactOptions = FrmPrintFactOptions.PrintFactOption.Model
                            frm.OutputFile = Nothing
                            frm.ShowDialog(CInt(fgResult(row, colDef.id)), slBaseGrid.defs.AutoPrintMode.PrintoutNoDialog)
                            If frm.PrintCanceled Then Exit Sub
                            outputPDFFile = frm.OutputFile
                        End Using
                    End If


                    msg.Show(String.Format("Impression en cours {0} / {1} ...", nbrElemProcessed, nbrElemSelected))

                    ' Column 2 is the invoice number.
                    idx = CStr(fgResult(row, 2))

                    If String.IsNullOrEmpty(idx) Then

                        idx = nbrElemProcessed.ToString

                    End If

                    ' The key is the invoice number (column 2), or the running count when the
                    ' number is empty. A duplicate key makes Add throw, and the error is rethrown
                    ' as SyvozaException below.
                    lstPdf.Add(idx, outputPDFFile)

                End If

            Next

            msg.Show("Création du fichier final ...")
            cPDFTools.MergeFiles(lstPdf, outputFile)

        Catch ex As Exception
            msg.Hide()
            Throw New cTools.SyvozaException("Erreur lors de la génération du pdf", ex)
        Finally
            msg.Hide()
            msg.Dispose()
            For Each fi As String In lstPdf.Values
                If System.IO.File.Exists(fi) Then System.IO.File.Delete(fi)
            Next
        End Try

    End Sub

    Protected Overrides Sub HandleCustomMenu1()
        ExportSelectionToPdf()
    End Sub

    ''' <summary>
    ''' Builds the search filters, each added identically to the regular and free-form views. -1 in
    ''' a combo means no filter for that field, and the current depot filter is always applied.
    ''' </summary>
    Private Sub DSRechFactureClient_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSRechFactureClient.BeforeFill

        Dim filterIdDest As String = gClientSelector.BuildElemFilter("idDest")

        ' A nonzero length converts to True. The client filter is added only when the selector
        ' returns a condition.
        If filterIdDest.Length Then
            e.Filter.Add(New C1.Data.FilterCondition(DSRechFactureClient, dvFactureClient.TableViewName, filterIdDest))
            e.Filter.Add(New C1.Data.FilterCondition(DSRechFactureClient, dvFactureClientLibre.TableViewName, filterIdDest))
        End If

        If CInt(cbEtat.SelectedValue) <> -1 Then
            e.Filter.Add(New C1.Data.FilterCondition(DSRechFactureClient, dvFactureClient.TableViewName, "etat = " & CInt(cbEtat.SelectedValue)))
            e.Filter.Add(New C1.Data.FilterCondition(DSRechFactureClient, dvFactureClientLibre.TableViewName, "etat = " & CInt(cbEtat.SelectedValue)))
        End If

        If CInt(cbAgent.SelectedValue) <> -1 Then
            e.Filter.Add(New C1.Data.FilterCondition(DSRechFactureClient, dvFactureClient.TableViewName, "idAgent = " & CInt(cbAgent.SelectedValue)))
            e.Filter.Add(New C1.Data.FilterCondition(DSRechFactureClient, dvFactureClientLibre.TableViewName, "idAgent = " & CInt(cbAgent.SelectedValue)))
        End If

        If CInt(cbModeRegl.SelectedValue) <> -1 Then
            e.Filter.Add(New C1.Data.FilterCondition(DSRechFactureClient, dvFactureClient.TableViewName, "modeRegl = " & CInt(cbModeRegl.SelectedValue)))
            e.Filter.Add(New C1.Data.FilterCondition(DSRechFactureClient, dvFactureClientLibre.TableViewName, "modeRegl = " & CInt(cbModeRegl.SelectedValue)))
        End If

        ' The due-date interval applies only when the due-date checkbox is on, which also enables
        ' the date control.
        If chkFilterEch.Checked Then
            e.Filter.Add(New C1.Data.FilterCondition(DSRechFactureClient, dvFactureClient.TableViewName, UcDateEcheance.SearchInterval("dateEch")))
            e.Filter.Add(New C1.Data.FilterCondition(DSRechFactureClient, dvFactureClientLibre.TableViewName, UcDateEcheance.SearchInterval("dateEch")))
        End If

        e.Filter.Add(New C1.Data.FilterCondition(DSRechFactureClient, dvFactureClient.TableViewName, "idMag = " & gIdDepot))
        e.Filter.Add(New C1.Data.FilterCondition(DSRechFactureClient, dvFactureClientLibre.TableViewName, "idMag = " & gIdDepot))

    End Sub

    ''' <summary>
    ''' The four mail and reminder texts are stored per form, so they survive between sessions.
    ''' </summary>
    Protected Overrides Sub SaveDialogOptions()

        MyBase.SaveDialogOptions()

        slBase.defs.gDialogOptMgr.SetOption(Me, "DefaultMailSubject", _defaultMailSubject)
        slBase.defs.gDialogOptMgr.SetOption(Me, "DefaultMailMessage", _defaultMailMessage)
        slBase.defs.gDialogOptMgr.SetOption(Me, "DefaultRelanceSubject", _defaultRelanceSubject)
        slBase.defs.gDialogOptMgr.SetOption(Me, "DefaultRelanceMessage", _defaultRelanceMessage)

    End Sub
    ''' <summary>
    ''' Empty strings are the defaults when no option is stored yet.
    ''' </summary>
    Protected Overrides Sub LoadDialogOptions()

        MyBase.LoadDialogOptions()

        _defaultMailSubject = slBase.defs.gDialogOptMgr.GetOption(Me, "DefaultMailSubject", "")
        _defaultMailMessage = slBase.defs.gDialogOptMgr.GetOption(Me, "DefaultMailMessage", "")

        _defaultRelanceSubject = slBase.defs.gDialogOptMgr.GetOption(Me, "DefaultRelanceSubject", "")
        _defaultRelanceMessage = slBase.defs.gDialogOptMgr.GetOption(Me, "DefaultRelanceMessage", "")

    End Sub
End Class
