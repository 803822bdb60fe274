' Shows one free-form invoice or credit note, either internal or client, and lets the user edit
' it: its totals, date, number, payment state, mention and payment schedule. Every step reads and
' writes the first row of dvBon. The detail dataset fills the line grid and the schedule view,
' RefreshBasFacture turns the row's per-rate VAT amounts into the footer totals in UcBF, and
' FillReglementsGC lists the payments applied to a sale invoice. A row whose montant is 0 puts the
' form in entry mode, which forces the totals dialog, enables OK only after it is confirmed, and
' deletes the invoice on cancel. SaveDataChanges writes everything in one transaction, then logs
' and optionally prints, and the print overrides build the address header and the footer from the
' same state.
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools.cTools
Imports Syvoza.slCommun.defs
Imports Syvoza.slBase.defs
Imports Syvoza.slBaseGrid.defs
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports Syvoza.slConnect


Public Class FrmDetailFaLibre

#Region "Déclarations"
    ''' <summary>
    ''' Column positions in the grid, in the same order as _myColList, so that the Item(ColDef.x)
    ''' calls in FillGrid land in the described columns.
    ''' </summary>
    Private Enum ColDef
        Libelle
        Qtt
        PU
        PT
        LastCol
    End Enum

    Private ReadOnly _myColList As New List(Of cGridColDesc) From {
        New cGridColDesc("Description", cGridColDesc.gridColType.StringType),
        New cGridColDesc("Quantité", cGridColDesc.gridColType.DecimalType, 2),
        New cGridColDesc("P.U.", cGridColDesc.gridColType.PriceType),
        New cGridColDesc("Total", cGridColDesc.gridColType.PriceType, 2)}

    Private _typeFacture As TypeFact
    ''' <summary>
    ''' Set in InitializeDialog when the stored montant is 0. It switches date handling, forces the
    ''' totals dialog on load, deletes the invoice on cancel and logs a creation instead of a
    ''' modification.
    ''' </summary>
    Private _modeSaisie As Boolean = False
    ''' <summary>
    ''' Read from the tvaFixe column in RefreshBasFacture and passed to the totals dialog; when
    ''' False, each VAT amount is adjusted by discount, escompte and parafiscal tax before summing.
    ''' </summary>
    Private _tvaFixe As Boolean
    ''' <summary>
    ''' Re-entry guard shared by the lblEtat and cbEtat handlers so that each one's update does not
    ''' bounce back through the other.
    ''' </summary>
    Protected Changing As Boolean
    ''' <summary>
    ''' Bound to cbEtat with ID as ValueMember, so cbEtat.SelectedValue carries the
    ''' EtatFactureClient value that is stored in the etat column through lblEtat.
    ''' </summary>
    Private ReadOnly _listEtatFactureClient As ListItem() = {New ListItem("Non réglée", EtatFactureClient.NonReglee),
                                                             New ListItem("Réglée", EtatFactureClient.Reglee),
                                                             New ListItem("En portefeuille", EtatFactureClient.PortFeuille)}
    ''' <summary>
    ''' Used only when the row's mention is DBNull; _mention takes precedence wherever the mention
    ''' is shown or printed.
    ''' </summary>
    Private _mentionDefaut As String = Nothing
    Private _mention As String = Nothing
    ''' <summary>
    ''' Invoice date at load; for client documents SaveDataChanges compares it with the saved date
    ''' to decide whether the client statistics are removed and added again.
    ''' </summary>
    Private _dateInit As Date
    ''' <summary>
    ''' Set from the print options dialog; when True, GetTextReportHeader returns an empty title.
    ''' </summary>
    Private _noPrintTitle As Boolean = False
#End Region

#Region "Initialisation"
    Public Sub New()

        InitializeComponent()

        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        Me.fixedRows = 1
        ' On adapte en fonction
        Me.fgAllowEdit = False
        Me.hasTotalRow = True

        ' In entry mode ChangeDate copies this picker value into dateFact, so a new invoice is
        ' dated now unless the user picks another date.
        dtpDate.Value = Now
        Me.ColList = _myColList
    End Sub

    Public Overloads Function ShowDialog(idBon As Integer, Optional printMode As AutoPrintMode = AutoPrintMode.NoAuto) As DialogResult
        Return MyBase.ShowDialog(idBon, printMode)
    End Function

    ''' <summary>
    ''' Sets the mode, type, labels and control visibility from the loaded row before
    ''' MyBase.InitializeDialog runs.
    ''' </summary>
    Protected Overrides Sub InitializeDialog()

        lblDate.Value = dvBon(0)("dateFact")
        _dateInit = lblDate.Value


        _typeFacture = dvBon(0)("type")
        Me.AddAverageCol(ColDef.PU, ColDef.PT, 1)

        ' Maps the stored invoice type to mode, document type, caption and icon; any other type
        ' throws. An internal credit note swaps the source and destination captions relative to an
        ' internal invoice. The number box is disabled in every case, so the number changes only
        ' through btChangeNum.
        Select Case _typeFacture

            Case TypeFact.AvoirInt
                Me.modeDeBon = ModeBon.Interne
                Me.typeBonText = My.Resources.TxtAvoirInterne
                Me.typeDeBon = TypeBon.AvoirAchat
                Me.lblTSource.Text = "Destinataire de l'avoir:"
                Me.lblTDest.Text = "Emetteur de l'avoir:"
                Me.tbNum.Enabled = False
                Me.SetIcon(My.Resources.Avoir_Int_16)

            Case TypeFact.FactureInt
                Me.modeDeBon = ModeBon.Interne
                Me.typeBonText = My.Resources.TxtFactureInterne
                Me.typeDeBon = TypeBon.FactureAchat
                Me.lblTSource.Text = "Emetteur de la facture:"
                Me.lblTDest.Text = "Destinataire de la facture:"
                Me.tbNum.Enabled = False
                Me.SetIcon(My.Resources.Fact_Int_16)

            Case TypeFact.AvoirClient
                Me.modeDeBon = ModeBon.Client
                Me.typeBonText = "Avoir client"
                Me.typeDeBon = TypeBon.AvoirVente
                Me.lblTSource.Text = "Depot:"
                Me.lblTDest.Text = "Client:"
                Me.tbNum.Enabled = False
                Me.SetIcon(My.Resources.Avoir_Base_16)

            Case TypeFact.FactureClient
                Me.modeDeBon = ModeBon.Client
                Me.typeBonText = "Facture client"
                Me.typeDeBon = TypeBon.FactureVente
                Me.lblTSource.Text = "Depot:"
                Me.lblTDest.Text = "Client:"
                Me.tbNum.Enabled = False
                Me.SetIcon(My.Resources.Fact_Base_16)

            Case Else
                Throw New SyvozaException("Type de bon inconnu " & _typeFacture)
        End Select

        ' Payment state applies only to client invoices and client credit notes.
        If (Not (_typeFacture = TypeFact.FactureClient OrElse _typeFacture = TypeFact.AvoirClient)) Then
            lblTEtat.Visible = False
            Me.cbEtat.Visible = False
            Me.lblEtat.Visible = False
        End If

        ' A number of "-1" means none has been assigned yet; SaveDataChanges assigns one and shows
        ' the number controls again.
        If CStr(dvBon(0)("numero")) = "-1" Then
            Me.tbNum.Visible = False
            Me.lblNum.Visible = False
            Me.btChangeNum.Visible = False
        End If

        If dvBon(0)("mention") Is DBNull.Value Then
            _mentionDefaut = Me.destInfo.mentionFacture
        Else
            _mention = dvBon(0)("mention")
        End If

        Me.cbEtat.DisplayMember = "Value"
        Me.cbEtat.ValueMember = "ID"
        Me.cbEtat.DataSource = _listEtatFactureClient

        ' A zero amount marks a new invoice: OK stays disabled until the totals dialog is
        ' confirmed, printing on save is pre-checked and the date picker replaces the label.
        ' Otherwise the label stays, and double-clicking it edits the date.
        If CDbl(dvBon(0)("montant")) = 0 Then
            Me.lblDate.Visible = False
            Me.btPrint.Visible = False
            Me.btOK.Enabled = False
            Me.chkPrint.Checked = True
            _modeSaisie = True
        Else
            Me.chkPrint.Visible = False
            Me.dtpDate.Visible = False
        End If

        If Me.modeDeBon = ModeBon.Fournisseur Then
            Me.btMention.Visible = False
        End If


        Me.Text = "Détail " & typeBonText

        'On cache les superflus
        lstEch.Splits(0).DisplayColumns(2).Visible = False
        lstEch.Splits(0).DisplayColumns(3).Visible = False

        MyBase.InitializeDialog()

    End Sub

    ''' <summary>
    ''' In entry mode the totals dialog opens before the form loads, with forceOK passed as True.
    ''' </summary>
    Protected Overrides Sub LoadDialog()
        If _modeSaisie Then
            ChangeFactTot(True)
        End If

        MyBase.LoadDialog()
    End Sub

    Private Sub SetEchGridVisibility()

        ' The ech flag is maintained by DispatchFact from whether any schedule entries exist.
        If CBool(dvBon(0)("ech")) Then
            lstEch.Visible = True
        Else
            lstEch.Visible = False
        End If

    End Sub

    Protected Overrides Sub RefreshPrintModeBoundControls()
        ' The ValueChanged handler of lblEtat then pushes this value into cbEtat.
        lblEtat.Value = dvBon(0)("etat")
        MyBase.RefreshPrintModeBoundControls()
    End Sub

    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()
        ' The footer control is display-only here; totals change only through ChangeFactTot, and
        ' RefreshBasFacture fills it from the row already loaded.
        Me.UcBF.Enabled = False
        RefreshBasFacture()
    End Sub

    ''' <summary>
    ''' The detail rows come from DSDetailFALibre, filtered to this invoice by the BeforeFill
    ''' handler. Each line gets Total = prix × quantite, for example 12.5 × 3 = 37.5. The return
    ''' value is the number of detail lines.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Me.DSDetailFALibre.Fill()


        Dim dvRow As C1.Data.C1DataRow
        For l = 0 To dvDetFactLibre.Count - 1
            dvRow = dvDetFactLibre(l)
            With fgResult.Rows.Add
                .Item(ColDef.Libelle) = dvRow("libelle")
                .Item(ColDef.PU) = dvRow("prix")
                .Item(ColDef.PT) = CDbl(dvRow("prix")) * CDec(dvRow("quantite"))
                .Item(ColDef.Qtt) = dvRow("quantite")
            End With
        Next

        FillReglementsGC()

        SetEchGridVisibility()

        Return dvDetFactLibre.Count

    End Function

    ''' <summary>
    ''' Only sale invoices list payments: the query joins each payment with its allocation to this
    ''' invoice. Each item is "date;payment total;amount applied", which PostPrintGrid reads back as
    ''' columns 0 to 2. The balance is TotalTTC minus the applied amounts, for example 120 - (50 +
    ''' 30) = 40.
    ''' </summary>
    Private Sub FillReglementsGC()

        lstRegl.ClearItems()

        Dim sommeRegl As Decimal

        If typeDeBon = TypeBon.FactureVente Then

            Using dc As New dcReglementDataContext(gDBConfigMgr.cxString)

                Dim qReglement = _
                    From r In dc.Reglement Join rf In dc.Regl_Facts _
                    On r.id Equals rf.idRegl _
                    Where rf.idFact = IdBon Select totalRegl = r.montant, r.dateEncaissement, rf.montant

                For Each reglement In qReglement
                    lstRegl.AddItem(String.Format("{0:dd/MM/yy};{1:c};{2:c}", reglement.dateEncaissement, reglement.totalRegl, reglement.montant))
                    sommeRegl += reglement.montant
                Next

                lblSoldeRegl.Text = String.Format("Solde: {0:c}", UcBF.TotalTTC - sommeRegl)
            End Using

        End If

        ' For any other document type the list was only cleared, so it is always hidden.
        If lstRegl.ListCount = 0 Then
            lstRegl.Visible = False
            lblSoldeRegl.Visible = False
        End If

    End Sub


    ''' <summary>
    ''' With refreshData, the bon table is first reloaded, as needed after the totals dialog has
    ''' saved. Total VAT is either the plain sum of the five montanttvaN columns or each amount × (1
    ''' - remise/100) × (1 - escompte/100) × (1 + taxepara/100). For example, 20 with remise 10 and
    ''' escompte 2 gives 20 × 0.9 × 0.98 = 17.64. Percentages are passed to UcBF as fractions, and
    ''' VAT is rounded to two decimals before RecalculateTotal.
    ''' </summary>
    Private Sub RefreshBasFacture(Optional refreshData As Boolean = False)

        If refreshData Then
            DSBon.Fill(dvBon.TableViewName)
        End If

        Dim dvRow = dvBon(0)
        Dim TotTva = 0.0


        ' Calcul du détail des TVA
        gTVAMgr.InitTVATable()

        _tvaFixe = CBool(dvRow("tvaFixe"))
        For i As Integer = 1 To 5
            gTVAMgr.AddAmountFromPos(i, dvRow("montanttva" & CStr(i)))
            If _tvaFixe Then
                TotTva += CDbl(dvRow("montanttva" & CStr(i)))
            Else
                TotTva += CDbl(dvRow("montanttva" & CStr(i))) * _
                                (1 - CDbl(dvRow("remise")) / 100) * (1 - CDbl(dvRow("escompte")) / 100) * (1 + CDbl(dvRow("taxepara")) / 100)
            End If
        Next

        With UcBF
            .Initialize()

            .TotalHT = dvRow("montantht")
            .Remise = CDbl(dvRow("remise")) / 100
            .Escompte = CDbl(dvRow("escompte")) / 100
            .TP = CDbl(dvRow("taxepara")) / 100
            .TransportTVA = CDbl(dvRow("transporttva")) / 100
            .TransportHT = dvRow("transportht")
            .TVA = Math.Round(TotTva, 2)

            .RecalculateTotal()
        End With
    End Sub

    Protected Overrides Sub PostFillGrid()
        ' Only on the first fill, before the form is shown, the footer TTC becomes the baseline
        ' that WriteLog subtracts to report how much a modification changed the total.
        If Not Me.Visible Then
            ' On corrige la totalisation
            Me.initialTotal = Me.UcBF.TotalTTC
            Me.initialQtt = 0
        End If
        MyBase.PostFillGrid()
    End Sub

    ''' <summary>
    ''' Free invoice lines have no linked record, so the base zoom behaviour is suppressed.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(gridRow As C1.Win.C1FlexGrid.Row)
        ' Pas de zoom sur un bon libre
    End Sub

    Private Sub ChangeMentionFacture()

        ' Prefilled with the current mention, or the default when none is stored.
        Dim newMention = cTools.GetMultilineInput("Mention facture", If(_mention Is Nothing, _mentionDefaut, _mention), 500)

        ' In VB a String compared to Nothing is also equal when empty, so both a cancelled prompt
        ' and an empty entry leave the mention unchanged.
        If newMention = Nothing Then
            Exit Sub
        End If

        _mention = newMention
        dvBon(0)("mention") = _mention

    End Sub

    ''' <summary>
    ''' The dispatch dialog edits dvEchFact for this invoice. On OK the ech flag becomes True when
    ''' at least one schedule entry remains, and the schedule list visibility follows it.
    ''' </summary>
    Private Sub DispatchFact()
        Using dspDiag As New frmFactDispatch()

            If dspDiag.ShowDialog(Me.IdBon, tbNum.Text, _typeFacture, Me.UcBF.TotalTTC, dvEchFact) = DialogResult.OK Then
                If dvEchFact.Count Then
                    dvBon(0)("Ech") = True
                Else
                    dvBon(0)("Ech") = False
                End If
                SetEchGridVisibility()
            End If

        End Using

    End Sub

    ''' <summary>
    ''' Passes the current footer values to the totals dialog and reloads the row on OK. In entry
    ''' mode OK becomes available. Otherwise btClose is hidden, which DataHasChanged treats as a
    ''' pending change.
    ''' </summary>
    Private Sub ChangeFactTot(Optional forceOK As Boolean = False)

        Using dlg As New frmDetailFATot()
            If dlg.ShowDialog(Me.IdBon, tbNum.Text, _typeFacture, UcBF.TotalHT, UcBF.Remise, _
                              UcBF.Escompte, UcBF.TP, UcBF.TransportHT, UcBF.TransportTVA, _
                              _tvaFixe, forceOK) = DialogResult.OK Then
                RefreshBasFacture(True)
                If _modeSaisie Then
                    Me.btOK.Enabled = True
                Else
                    Me.btClose.Visible = False
                End If
            End If

        End Using

    End Sub

    Private Sub ChangeDate()
        ' Stored as a short date string; the value is converted back with CDate when saved.
        dvBon(0)("dateFact") = CDate(dtpDate.Value).ToShortDateString
    End Sub

    ''' <summary>
    ''' Used in consult mode, where the date label replaces the picker; both the row and the label
    ''' are updated so printing shows the new date.
    ''' </summary>
    Private Sub ChangeDateConsult()
        Using dlg As New frmEnterDate()

            If dlg.ShowDialog(dvBon(0)("dateFact")) = Windows.Forms.DialogResult.OK Then
                dvBon(0)("dateFact") = dlg.Result
                Me.lblDate.Value = dlg.Result
            End If

        End Using
    End Sub

    ''' <summary>
    ''' The counter is read from NumBons for AchatFacture, keyed by destination for internal credit
    ''' notes and by source otherwise, the same keys SaveDataChanges uses to assign numbers. A
    ''' number is accepted only if it is below that counter and unused by another document of the
    ''' same type. With a counter of 150, 150 is refused and 149 is accepted if free.
    ''' </summary>
    Private Sub ChangeFactNumber()

        Dim newNum As Integer = tbNum.Value

        If EnterInteger("Entrez le nouveau numéro de facture", newNum) Then

            Dim numMaxFact As Integer
            If _typeFacture = TypeFact.AvoirInt Then
                numMaxFact = SqlUtils.GetIntegerFromBase(
                    String.Format("SELECT numero FROM NumBons WHERE type = {0} AND idSrc = {1}",
                        CInt(TypeNumerotationBon.AchatFacture), idDest))
            Else
                numMaxFact = SqlUtils.GetIntegerFromBase(
                    String.Format("SELECT numero FROM NumBons WHERE type = {0} AND idSrc = {1}",
                        CInt(TypeNumerotationBon.AchatFacture), idSource))
            End If

            If newNum >= numMaxFact Then
                SyvozaMessage.Show(
                    String.Format("Le numéro entré est supérieur ou egal au dernier numéro de facture enregistré ({0}).", numMaxFact),
                        "L'opération ne peut être effectuée", "Modification facture")
                Exit Sub
            End If

            If SqlUtils.GetIntegerFromBase(
                    String.Format("SELECT count(*) FROM FactureAvoir WHERE type = {0} AND numero = {1}",
                        CInt(_typeFacture), newNum)) <> 0 Then
                SyvozaMessage.Show("Ce numéro est déjà utilisé dans une facture.",
                                   "L'opération ne peut être effectuée", "Modification facture")
                Exit Sub
            End If

            dvBon(0)("numero") = newNum
            tbNum.Value = newNum

        End If

    End Sub

    ''' <summary>
    ''' In entry mode the picker date is copied first. Pending edits on both binding sources are
    ''' ended before the datasets are checked, because otherwise they would not show as changes. A
    ''' hidden btClose reports totals saved through ChangeFactTot.
    ''' </summary>
    Protected Overrides Function DataHasChanged() As Boolean
        Dim hasChanged = False

        If _modeSaisie Then
            ChangeDate()
        End If

        Me.BindingContext(dvBon).EndCurrentEdit()

        If DSBon.HasChanges Then
            hasChanged = True
        End If

        Me.BindingContext(dvEchFact).EndCurrentEdit()
        If DSDetailFALibre.HasChanges() Then
            hasChanged = True
        End If

        If Me.btClose.Visible = False Then
            hasChanged = True
        End If

        Return hasChanged

    End Function

    ''' <summary>
    ''' Detail and schedule changes, number assignment, client statistics and the UpdateFact call
    ''' share one transaction; any exception rolls it all back and is rethrown wrapped. Logging and
    ''' printing run only after the commit.
    ''' </summary>
    Protected Overrides Function SaveDataChanges() As Boolean


        Try
            gTxMgr.StartTransaction()

            If DSDetailFALibre.HasChanges() Then
                DSDetailFALibre.Update()
            End If

            ' S'il reste un bon à -1 c'est qu'on a jamais affecté de numêro au bon
            If CStr(dvBon(0)("numero")) = "-1" Then
                Me.tbNum.Visible = True
                Me.lblNum.Visible = True
                If _typeFacture = TypeFact.AvoirInt Then
                    dvBon(0)("numero") = slCommun.Utils.CalculateNumBon(TypeNumerotationBon.AchatFacture, idDest).ToString
                Else
                    dvBon(0)("numero") = slCommun.Utils.CalculateNumBon(TypeNumerotationBon.AchatFacture, idSource).ToString
                End If
                dvBon(0).EndEdit()
            End If

            ' Si date changée sur facture client
            Dim dateBon As Date
            ' dateBon is assigned only inside this branch; the identical condition further down
            ' ensures the comparison there uses it.
            If (_typeFacture = TypeFact.FactureClient OrElse _typeFacture = TypeFact.AvoirClient) Then

                dateBon = dvBon(0)("dateFact")
                If _dateInit <> dateBon Then
                    ' On supprime l'ancienne
                    cStatClient.DeleteStatFact(dvBon(0)("id"))
                End If
            End If

            If DSBon.HasChanges Then
                Using proc As New cProcExec("UpdateFact")
                    proc.AddParam("id", dvBon(0)("id"))
                    proc.AddParam("numero", dvBon(0)("numero"))
                    proc.AddParam("ech", dvBon(0)("ech"))
                    proc.AddParam("date", CDate(dvBon(0)("dateFact")).ToShortDateString)
                    proc.AddParam("etat", dvBon(0)("etat"))
                    proc.AddParam("mention", dvBon(0)("mention"))
                    proc.Exec()
                End Using
            End If

            If _typeFacture = TypeFact.FactureClient OrElse _typeFacture = TypeFact.AvoirClient Then
                ' Si date on rajoute sur facture client
                If _dateInit <> dateBon Then
                    'Gestion des stats
                    cStatClient.AddStatFact(dvBon(0)("id"))
                End If
            End If

            gTxMgr.CommitTransaction()

        Catch ex As Exception
            gTxMgr.RollbackTransaction()
            Throw New SyvozaException("Erreur de mise à jour.", ex)
        End Try

        WriteLog()

        If chkPrint.Checked Then
            ProcessPrintGrid()
        End If

        Return True

    End Function

    ''' <summary>
    ''' In entry mode the invoice row already exists in the database, so cancelling removes it
    ''' through DeleteFacture; in consult mode nothing is undone here.
    ''' </summary>
    Protected Overrides Sub CancelDataChanges()
        If _modeSaisie Then
            SqlUtils.ExecSimpleProc("DeleteFacture", "idBon", IdBon)
        End If
    End Sub

    ''' <summary>
    ''' A creation logs the full TTC. A modification logs the change from the baseline set in
    ''' PostFillGrid, for example 120 - 100 = 20.
    ''' </summary>
    Protected Overrides Sub WriteLog()
        If _modeSaisie Then
            slCommun.Utils.LogOperation(idSource, String.Format("Création {0} N°{1} ({2})", typeBonText, Me.tbNum.Text, lblDest.Text),
                          UcBF.TotalTTC, 0, TypeOperation.Fournisseur, IdBon, False, False)
        Else
            slCommun.Utils.LogOperation(idSource, String.Format("Modification {0} N°{1} ({2}) du {3:dd/MM/yy}", _
                                                 typeBonText, tbNum.Text, lblDest.Text, lblDate.Value),
                                   UcBF.TotalTTC - initialTotal, 0, TypeOperation.Fournisseur, IdBon, False, False)

        End If
    End Sub

    ''' <summary>
    ''' Unless SkipPrintOpt is set, the options dialog supplies the copy count and title flag, and
    ''' cancelling it aborts printing; the label lets the skip case jump straight to the base print.
    ''' </summary>
    Protected Overrides Sub ProcessPrintGrid(forcePreview As Boolean)

        If Me.SkipPrintOpt Then GoTo print
        Using diag As New FrmPrintFactOptions()
            If diag.ShowDialog(False) = Windows.Forms.DialogResult.OK Then
                Me.NbrPrint = diag.NbrPrint
                _noPrintTitle = diag.NoTitle
            Else
                Exit Sub
            End If
        End Using

print:
        MyBase.ProcessPrintGrid(forcePreview)
    End Sub

    ''' <summary>
    ''' Loads the stored print options without showing the dialog, so emailed documents respect the
    ''' same title setting.
    ''' </summary>
    Protected Overrides Sub EmailGrid()
        Using diag As New FrmPrintFactOptions()
            ' On force cette diag à charger les paramètres
            diag.ForceLoadOptions()
            _noPrintTitle = diag.NoTitle
        End Using

        MyBase.EmailGrid()
    End Sub

    ''' <summary>
    ''' Same as EmailGrid: only the title flag is taken from the stored options before the PDF is
    ''' written.
    ''' </summary>
    Protected Overrides Sub SavePdfGrid(Optional ByVal fileName As String = Nothing)
        Using diag As New FrmPrintFactOptions()

            ' On force cette diag à charger les paramètres
            diag.ForceLoadOptions()
            _noPrintTitle = diag.NoTitle
        End Using

        MyBase.SavePdfGrid(fileName)
    End Sub

    Protected Overrides Function IncludeLogoInHeader() As Boolean
        ' La facture & le bon d'achat sont des documents commerciaux
        Return slBase.Utils.IsBonClient(typeDeBon)
    End Function

    ''' <summary>
    ''' The title is typeBonText cut at its first space by SubstringBeforeFirst, or empty when the
    ''' options ask for no title.
    ''' </summary>
    Protected Overrides Function GetTextReportHeader() As String
        If _noPrintTitle Then
            Return ""
        Else
            Return SubstringBeforeFirst(typeBonText, " ")
        End If
    End Function

    ''' <summary>
    ''' Internal documents put the issuer on the left: the source for an invoice and the destination
    ''' for a credit note. For client documents the number and date rows go after both addresses
    ''' when a logo is printed, and before them when there is none.
    ''' </summary>
    Protected Overrides Sub PrintHeader()

        Dim adressTable As C1.C1Preview.RenderTable

        Select Case modeDeBon
            Case slBase.ModeBon.Interne

                ' 1er cadre avec les adresses
                adressTable = cp.PrepareAdressHeader

                ' Adresses
                If _typeFacture = TypeFact.FactureInt Then
                    sourceInfo.FillAdressTable(adressTable, cFournMagInfo.FillAddressTablePosition.TopLeft)
                    AddHeaderInfo(adressTable)
                    destInfo.FillAdressTable(adressTable, cFournMagInfo.FillAddressTablePosition.TopRight)
                Else
                    destInfo.FillAdressTable(adressTable, cFournMagInfo.FillAddressTablePosition.TopLeft)
                    AddHeaderInfo(adressTable)
                    sourceInfo.FillAdressTable(adressTable, cFournMagInfo.FillAddressTablePosition.TopRight)
                End If

                ' Print the adress header
                cp.AddElement(adressTable)

            Case slBase.ModeBon.Client
                ' 1er cadre avec les adresses
                adressTable = cp.PrepareAdressHeader

                ' Adresses
                If Not gGlobalOptions.LogoPosition = LogoPos.NoLogo Then
                    sourceInfo.FillAdressTable(adressTable, cFournMagInfo.FillAddressTablePosition.TopLeft)
                    destInfo.FillAdressTable(adressTable, cFournMagInfo.FillAddressTablePosition.TopRight)
                    AddHeaderInfo(adressTable)
                Else
                    AddHeaderInfo(adressTable)
                    sourceInfo.FillAdressTable(adressTable, cFournMagInfo.FillAddressTablePosition.TopLeft)
                    destInfo.FillAdressTable(adressTable, cFournMagInfo.FillAddressTablePosition.TopRight)
                End If

                ' Print the adress header
                cp.AddElement(adressTable)
        End Select

        ' Print the generic header
        MyBase.PrintHeader()
    End Sub

    ''' <summary>Retourne l'adresse email d'envoi du bon</summary>
    Protected Overrides Function GetEmailDestination() As String
        ' For an internal credit note the source receives the email, matching its role as
        ' recipient in the captions; unknown modes get an empty address.
        Select Case modeDeBon
            Case slBase.ModeBon.Interne
                If _typeFacture = TypeFact.FactureInt Then
                    Return destInfo.eMailFacturation
                Else
                    Return sourceInfo.eMailFacturation
                End If
            Case slBase.ModeBon.Client
                Return destInfo.eMailFacturation
        End Select
        Return ""
    End Function


    ''' <summary>
    ''' Appends rows from the table's current row count: number, date (the picker in entry mode, the
    ''' label otherwise), and for client documents the VAT code and client number when they are
    ''' non-empty. It then pads with blank cells up to row 5. Starting at 0 with no VAT code or
    ''' client number, rows 0 and 1 are used and rows 2 to 5 are padded.
    ''' </summary>
    Private Sub AddHeaderInfo(adressTable As C1.C1Preview.RenderTable)

        With adressTable

            Dim rowInd = .Rows.Count

            .Cells(rowInd, 1).Text = "N°:"
            .Cells(rowInd, 2).Text = tbNum.Text
            rowInd += 1

            .Cells(rowInd, 1).Text = "Date:"
            If _modeSaisie Then
                .Cells(rowInd, 2).Text = CDate(dtpDate.Value).ToShortDateString
            Else
                .Cells(rowInd, 2).Text = lblDate.Value
            End If
            rowInd += 1

            If modeDeBon = slBase.ModeBon.Client Then
                If destInfo.codeTVA IsNot Nothing AndAlso destInfo.codeTVA.Length <> 0 Then
                    adressTable.Cells(rowInd, 1).Text = "N° TVA:"
                    adressTable.Cells(rowInd, 2).Text = destInfo.codeTVA
                    rowInd += 1
                End If

                Dim adresseFact = SqlUtils.GetStringFromBase("SELECT numClient FROM client WHERE idFournMag = " & idDest)
                ' A non-zero Length converts to True, so the row is added only for a non-empty
                ' client number.
                If adresseFact.Length Then
                    adressTable.Cells(rowInd, 1).Text = "N° Client:"
                    adressTable.Cells(rowInd, 2).Text = adresseFact
                    rowInd += 1
                End If
            End If

            ' Rajout de lignes vides pour que les 2 infos soient affichées sur la même colonne que le logo
            Do While rowInd < 6
                adressTable.Cells(rowInd, 1).Text = " "
                rowInd += 1
            Loop
        End With

    End Sub

    ''' <summary>
    ''' Builds the footer table from the observation, the mention, the schedule and the payments,
    ''' then adds it with the footer grid and the issuer's footer info. Each block writes at
    ''' Rows.Count, so it starts just below the rows already filled.
    ''' </summary>
    Protected Overrides Sub PostPrintGrid()

        ' Bas de pages génériques
        Dim tableBasFact = cp.PrepareBasFacture()

        ' Si une observation a été saisie on la met dans 
        ' le bas de bon
        Dim obs = CStr(dvBon(0)("obs"))
        If Len(obs) Then
            cp.AddText(vbCrLf & vbCrLf & obs)
        End If

        ' Ajout mention facture
        If Me.modeDeBon <> slBase.ModeBon.Fournisseur Then
            tableBasFact.Cells(0, 0).Text = If(_mention Is Nothing, _mentionDefaut, _mention)
            tableBasFact.Cells(1, 0).Text = " "
        End If

        ' Ajout des échéances
        If dvEchFact.Count Then
            Dim txEch = "Echéances: "
            For l = 0 To dvEchFact.Count - 1
                txEch &= String.Format("{0:dd/MM/yy}: {1:c}; ", CDate(dvEchFact(l)("dateEch")), dvEchFact(l)("montant"))
            Next

            tableBasFact.Cells(tableBasFact.Rows.Count, 0).Text = txEch
            tableBasFact.Cells(tableBasFact.Rows.Count + 1, 0).Text = " "
        End If

        If lstRegl.ListCount Then
            Dim txRegl = "Règlements:" & vbCrLf

            Dim rMontant As Decimal
            For l = 0 To lstRegl.ListCount - 1
                txRegl &= String.Format("Date: {0} - Montant règlement: {1} - Montant utilisé: {2}" & vbCrLf, lstRegl.GetItemText(l, 0), lstRegl.GetItemText(l, 1), lstRegl.GetItemText(l, 2))
                ' Parses back the currency text that FillReglementsGC formatted, after removing
                ' the euro sign; this relies on the current culture parsing its own {2:c} output.
                rMontant += CDec(lstRegl.GetItemText(l, 2).Replace("€", "").Trim)
            Next

            tableBasFact.Cells(tableBasFact.Rows.Count, 0).Text = txRegl
            ' Recomputes the balance from the printed amounts, so it matches lblSoldeRegl only
            ' while the list still holds every applied amount.
            tableBasFact.Cells(tableBasFact.Rows.Count + 1, 0).Text = String.Format("Solde facture: {0:c}", UcBF.TotalTTC - rMontant)
            tableBasFact.Cells(tableBasFact.Rows.Count + 2, 0).Text = " "
        End If

        ' On ajoute le tableau
        cp.AddTableGridWithoutBreak(tableBasFact, tableBasFact.Rows.Count, 0, UcBF.Grid)

        ' REmove borders
        tableBasFact.Cells(tableBasFact.Rows.Count - 1, 0).Style.Borders.All = C1.C1Preview.LineDef.Default

        ' On ajoute le soutart
        cp.AddElementToBottom(tableBasFact)

        ' Appel de l'événement permettant de rajouter du texte
        If Me.modeDeBon <> slBase.ModeBon.Fournisseur Then
            If _typeFacture = TypeFact.AvoirInt Then
                Me.destInfo.AddInfoToFooter(cp)
            Else
                Me.sourceInfo.AddInfoToFooter(cp)
            End If
        End If

    End Sub

#End Region

#Region "Evènements"
    Private Sub btDispatch_Click(sender As System.Object, e As System.EventArgs) Handles btDispatch.Click
        DispatchFact()
    End Sub

    Private Sub btChange_Click(sender As System.Object, e As System.EventArgs) Handles btChange.Click
        ChangeFactTot()
    End Sub

    ''' <summary>
    ''' Ignored while the form initialises, so setting the picker in the constructor does not write
    ''' into the row.
    ''' </summary>
    Private Sub dtpDate_ValueChanged(sender As Object, e As System.EventArgs) Handles dtpDate.ValueChanged
        If initializingForm Then Exit Sub

        ChangeDate()
    End Sub

    Private Sub lblDate_DoubleClick(sender As Object, e As System.EventArgs) Handles lblDate.DoubleClick
        ChangeDateConsult()
    End Sub

    Private Sub lblEtat_ValueChanged(sender As Object, e As System.EventArgs) Handles lblEtat.ValueChanged
        ' DBNull is skipped because CInt would fail on it.
        If Changing Or lblEtat.Value Is DBNull.Value Then Exit Sub

        Changing = True
        cbEtat.SelectedValue = CInt(lblEtat.Value)
        Changing = False

    End Sub

    Private Sub cbEtat_SelectedValueChanged(sender As Object, e As System.EventArgs) Handles cbEtat.SelectedValueChanged
        If Changing Or initializingForm Then Exit Sub

        Changing = True
        lblEtat.Value = cbEtat.SelectedValue
        Changing = False

    End Sub

    Private Sub btChangeNum_Click(sender As System.Object, e As System.EventArgs) Handles btChangeNum.Click
        ChangeFactNumber()
    End Sub

    Private Sub btMention_Click(sender As System.Object, e As System.EventArgs) Handles btMention.Click
        ChangeMentionFacture()
    End Sub

    ''' <summary>
    ''' Both the detail lines and the schedule entries are limited to this invoice before
    ''' DSDetailFALibre loads.
    ''' </summary>
    Private Sub DSDetailFALibre_BeforeFill(sender As System.Object, e As C1.Data.FillEventArgs) Handles DSDetailFALibre.BeforeFill
        e.Filter.Add(New C1.Data.FilterCondition(DSDetailFALibre, dvDetFactLibre.TableViewName, "idFact = " & IdBon))
        e.Filter.Add(New C1.Data.FilterCondition(DSDetailFALibre, dvEchFact.TableViewName, "idFact = " & IdBon))
    End Sub

#End Region

    ''' <summary>
    ''' When True, ProcessPrintGrid keeps the current copy count and title flag instead of asking
    ''' for them.
    ''' </summary>
    Public SkipPrintOpt As Boolean = False

End Class
