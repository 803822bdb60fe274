' Shows, edits and prints one invoice or credit note of any of the six kinds accepted by
' InitializeDialog, on top of the inherited note detail form. InitializeDialog reads the header
' row dvBon(0) to choose mode, labels and states. PrepareGrid lays out three grids and the totals
' footer, FillGrid loads the linked notes, models, observations and payments, and PostFillGrid
' recomputes VAT per line. A zero amount on opening means entry mode: totals are asked at once and
' cancelling deletes the invoice. Both data sets filter each fill on IdBon in BeforeFill, so
' _currentDv must name a view before DSDetailFA2.Fill.
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slBase
Imports Syvoza.slTools
Imports C1.C1Preview
Imports C1.Data
Imports Syvoza.slBons
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input, C1.Win.C1List
Imports Syvoza.slBaseGrid.defs

Public Class FrmDetailFa
    Inherits frmDetailBon
    ''' <summary>
    ''' Column layout of fgResult, the list of linked notes. Its order must match ColDef, because
    ''' FillGrid, ZoomGrid and the subtotal labelling index these rows by ColDef values. The last
    ''' column holds the note id used to open a note and to find its date.
    ''' </summary>
    Private ReadOnly _myColList As New List(Of cGridColDesc) From _
        {New cGridColDesc("N°", cGridColDesc.gridColType.Text), _
         New cGridColDesc("Montant", cGridColDesc.gridColType.Currency), _
         New cGridColDesc("Date livr.", cGridColDesc.gridColType.ShortDate), _
         New cGridColDesc("Atyp.", cGridColDesc.gridColType.CheckBox), _
         New cGridColDesc("idBon", cGridColDesc.gridColType.NoEdit, 1)}
    ''' <summary>
    ''' Label of the linked-note list, set per invoice type in InitializeDialog and shown as the
    ''' caption of gbResult.
    ''' </summary>
    Dim _typeBLStr As String
    ''' <summary>
    ''' Kind of invoice read from the header row. It drives icons, titles, the numbering entity
    ''' (idDest for internal credit notes, idSource otherwise), client statistics, mail address and
    ''' footer source.
    ''' </summary>
    Protected TypeFacture As TypeFact
    ''' <summary>
    ''' View being loaded into a grid. DSDetailFA2_BeforeFill filters on this view's name, so it
    ''' must be assigned before every DSDetailFA2.Fill.
    ''' </summary>
    Dim _currentDv As C1DataView
    ''' <summary>
    ''' Set when the model view comes back empty. The article grid is then never built, weights are
    ''' not printed and printing falls back to the base list.
    ''' </summary>
    Dim _isAtypique As Boolean = False
    ''' <summary>
    ''' True when the invoice amount was zero at opening, meaning the invoice was just created. The
    ''' totals dialog opens at once, the date comes from dtpDate and cancelling deletes the invoice.
    ''' </summary>
    Dim _modeSaisie As Boolean = False
    ''' <summary>
    ''' Copy of the header's tvaFixe flag. When set, stored VAT amounts are used as they are instead
    ''' of being scaled by the discount, early-payment and para-tax rates.
    ''' </summary>
    Dim _tvaFixe As Boolean
    ''' <summary>
    ''' Default mention from destInfo, used only while the header row has no stored mention.
    ''' _mention, once set, always takes priority over it.
    ''' </summary>
    Dim _mentionDefaut As String = Nothing
    Dim _mention As String = Nothing
    ''' <summary>
    ''' Print options, read from the saved dialog options or the print options dialog. They decide
    ''' which blocks PostPrintGrid adds and which columns PrepareGridForPrint hides.
    ''' </summary>
    Dim _printObsMod As Boolean = False
    Dim _printObsBL As Boolean = False
    Dim _printPoids As Boolean = False
    Dim _printTVA As Boolean = False
    Dim _noPrintTitle As Boolean = False
    Dim _printLogo As Boolean = False
    ''' <summary>
    ''' Observation texts of all linked notes, one per line, collected in FillGrid and printed when
    ''' _printObsBL is set.
    ''' </summary>
    Dim _obsBL As String = ""
    ''' <summary>
    ''' True only for client invoices when the database configuration flag tested in
    ''' InitializeDialog is on. It adds the lot and use-by columns to the article grid.
    ''' </summary>
    Dim _isDorsatecFC As Boolean
    ''' <summary>
    ''' Caption of the note-number column in all three grids. It is a delivery-note or a return-note
    ''' number depending on the invoice type.
    ''' </summary>
    Dim _colNumCaption As String = ""
    ''' <summary>
    ''' Re-entrancy guard for the label/combo pairs. While it is set, each ValueChanged handler
    ''' ignores the change it caused in its partner control.
    ''' </summary>
    Protected Changing As Boolean

    ''' <summary>
    ''' Invoice date at load time. SaveDataChanges compares it with the saved date to decide whether
    ''' client statistics must be rebuilt.
    ''' </summary>
    Dim _dateInit As Date
    ''' <summary>
    ''' Due date returned by cClientFactInfo for client invoices. An échéance is created only when
    ''' it differs from today.
    ''' </summary>
    Dim _dateEchFactureClient As Date

    ''' <summary>
    ''' Running VAT and taxable totals for one VAT rate. RefreshTVA creates one per distinct rate
    ''' and adds each line's amounts. Example: two lines at 0.2 with HT 100 and 50 end as tva 30 and
    ''' ht 150.
    ''' </summary>
    Class TVAValues
        Public Property tva As Double
        Public Property ht As Double
        Public Sub New(tva As Double, ht As Double)
            Me.tva = tva
            Me.ht = ht
        End Sub
        Public Sub Add(tva As Double, ht As Double)
            Me.tva += tva
            Me.ht += ht
        End Sub
    End Class
    ''' <summary>
    ''' Maps a rate, as a fraction such as 0.2, to its totals. It is rebuilt by each RefreshTVA and
    ''' printed as a breakdown only when it has more than one key.
    ''' </summary>
    Dim _tvaDict As New Dictionary(Of Double, TVAValues)

#Region "Column Definitions"
    ''' <summary>
    ''' Column indexes of fgResult, in _myColList order. Column 2 (DateLivr) is appended to subtotal
    ''' captions, and column 3 (IsAty) marks notes that have no detail lines.
    ''' </summary>
    Private Enum ColDef
        Numero = 0
        Montant
        DateLivr
        IsAty
        IdBon
        LastCol
    End Enum
    ''' <summary>
    ''' Column indexes of fgDetail, the per-article grid. Columns NumBL to Longueur (1 to 9) are
    ''' merged on subtotal and total rows. Lot and Dlu show only for the flagged client invoices.
    ''' </summary>
    Private Enum ColDefBonDetail
        IdLivr = 0
        NumBL
        IdArt
        NomFourn
        NomCat
        NomScat
        NomMod
        Couleur
        Taille
        Longueur
        Quantite
        Lot
        Dlu
        Montant
        Total
        txTva
        montantTva
        TTC
        LastCol
	End Enum
    ''' <summary>
    ''' Column indexes of fgCumulModel. PrepareGrid sets Cols.Count to LastCol.
    ''' </summary>
    Protected Enum ColDefModel
        IdLivr = 0
        Numero
        Fourn
        Cat
        Scat
        Model
        Couleur
        Qte
        PAM
        PAT
        txTva
        montantTva
        TTC
        Poids
        IdMod
        LastCol
    End Enum
    ''' <summary>
    ''' The two columns of fgObs: model description and its observations.
    ''' </summary>
    Private Enum ColDefObservations
        DescMod
        Observation
        LastCol
	End Enum
#End Region

    ''' <summary>
    ''' Tells the base form that this detail form is an invoice.
    ''' </summary>
    Protected Overrides ReadOnly Property TypeBonFacture As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Sets defaults before any data is loaded: a read-only grid with no base total row, today's
    ''' date for entry mode and the note-list column layout.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        fgAllowEdit = False
        HasTotalRow = False
        dtpDate.Value = Now()
        ColList = _myColList
        fgCumulModel.Dock = DockStyle.Fill

    End Sub

    ''' <summary>
    ''' Exposes the base ShowDialog taking the invoice id. By default the form opens for reading.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal idDuBon As Integer, Optional aPrintMode As AutoPrintMode = AutoPrintMode.ReadForm) As DialogResult
        Return MyBase.ShowDialog(idDuBon, aPrintMode)
    End Function
    ''' <summary>
    ''' Configures the form from the header row before the base initialization runs. Each TypeFact
    ''' value sets the mode, title word, base note type, list label and number caption; any other
    ''' value throws. Example: AvoirInterne gets ModeBon.Interne, note type bonRetour and the
    ''' caption "N° B.R.".
    ''' </summary>
    Protected Overrides Sub InitializeDialog()
        lblDate.Value = dvBon(0).Item("dateFact")
        _dateInit = CDate(lblDate.Value)
        Dim etats As ListItem() = {}
        TypeFacture = CType(dvBon(0)("type"), TypeFact)
        Select Case TypeFacture
            Case TypeFact.facture
                Me.SetIcon(My.Resources.Fact_Base_16)
                Me.ModeDeBon = ModeBon.Acte
                Me.typeBonText = "Facture"
                Me.typeDeBon = TypeBon.facture
                _typeBLStr = "Bons de livraison"
                Me.SetIcon(My.Resources.Fact_Base_16)
                _colNumCaption = "N° B.L."
            Case TypeFact.Avoir
                Me.SetIcon(My.Resources.Avoir_Rech_16)
                Me.ModeDeBon = ModeBon.Acte
                Me.typeBonText = "Avoir"
                Me.typeDeBon = TypeBon.bonRetour
                _typeBLStr = "Bons de retour"
                Me.SetIcon(My.Resources.Avoir_Base_16)
                _colNumCaption = "N° B.R."
            Case TypeFact.AvoirInterne
                Me.ModeDeBon = ModeBon.Interne
                Me.typeBonText = My.Resources.TxtAvoirInterne
                Me.typeDeBon = TypeBon.bonRetour
                _typeBLStr = "Bons de retour internes"
                lblTSource.Text = "Destinataire de l'avoir:"
                lblTDest.Text = "Emetteur de l'avoir:"
                Me.SetIcon(My.Resources.Avoir_Int_16)
                _colNumCaption = "N° B.R."
            Case TypeFact.FactureInterne
                Me.ModeDeBon = ModeBon.Interne
                Me.typeBonText = My.Resources.TxtFactureInterne
                Me.typeDeBon = TypeBon.facture
                _typeBLStr = "Bons de livraison internes"
                lblTSource.Text = "Emetteur de la facture:"
                lblTDest.Text = "Destinataire de la facture:"
                Me.SetIcon(My.Resources.Fact_Int_16)
                _colNumCaption = "N° B.L."
            Case TypeFact.AvoirClient
                Me.ModeDeBon = ModeBon.Client
                Me.typeBonText = "Avoir client"
                Me.typeDeBon = TypeBon.AvoirClient
                _typeBLStr = "Bons de retour client"
                Me.SetIcon(My.Resources.Avoir_Base_16)
                _colNumCaption = "N° B.R."
            Case TypeFact.factureClient
                Me.ModeDeBon = ModeBon.Client
                Me.typeBonText = "Facture client"
                Me.typeDeBon = TypeBon.FactureClient
                _typeBLStr = "Bons de livraison client"
                Me.SetIcon(My.Resources.Fact_Base_16)
                _colNumCaption = "N° B.L."
            Case Else
                Throw New cTools.SyvozaException("Type de bon inconnu " & TypeFacture)
        End Select

        'Etat
        If Me.ModeDeBon = ModeBon.Client Then
            lblTSource.Text = "Depot:"
            lblTDest.Text = "Client:"
            Using cx As New dcReglementDataContext(gDBConfigMgr.cxString)
                cbModeRegl.DisplayMember = "nom"
                cbModeRegl.ValueMember = "id"
                cbModeRegl.DataSource = cx.ModeReglClients.GetNewBindingList
            End Using
            etats = {New ListItem("Non réglée", fact_etat.notRegl), _
                     New ListItem("Réglée", fact_etat.Reglee), _
                     New ListItem("En portefeuille", fact_etat.EnPortef)}
        Else
            lblTModeRegl.Visible = False
            cbModeRegl.Visible = False
            lblModeRegl.Visible = False
        End If

        'Tools
        If Me.ModeDeBon = ModeBon.Acte Then
            Me.btMention.Visible = False
            Me.btChangeNum.Visible = False
            etats = {New ListItem("Non réglée", fact_etat.notRegl), _
                    New ListItem("Réglée", fact_etat.Reglee)}
        Else
            tbNum.Enabled = False
            If dvBon(0).Item("mention") Is DBNull.Value Then
                _mentionDefaut = destInfo.mentionFacture
            Else
                _mention = dvBon(0).Item("mention")
            End If
        End If

        ' Internal invoices have no payment state, so etats stays empty and the state controls are
        ' hidden.
        If Me.ModeDeBon = ModeBon.Interne Then
            Me.cbEtat.Visible = False
            Me.lblTEtat.Visible = False
            Me.lblEtat.Visible = False
        End If
        ' "-1" marks an invoice that has no number yet. SaveDataChanges assigns one and shows
        ' these controls again.
        If CStr(dvBon(0).Item("numero")) = "-1" Then
            tbNum.Visible = False
            lblNum.Visible = False
            btChangeNum.Visible = False
        End If
        cbEtat.DisplayMember = "Value"
        cbEtat.ValueMember = "ID"
        cbEtat.DataSource = etats

        ' A zero amount means the invoice has just been created. OK stays disabled until
        ' ChangeFactTot succeeds, the date comes from the picker and printing after save is
        ' offered. Otherwise the saved date stays in lblDate and is changed by double-clicking it.
        If CDbl(dvBon(0).Item("montant")) = 0 Then
            Me.lblDate.Visible = False
            btPrint.Visible = False
            btOK.Enabled = False
            chkPrint.Checked = True
            _modeSaisie = True
        Else
            chkPrint.Visible = False
            dtpDate.Visible = False
        End If

        Text = "Détail " & typeBonText
        gbResult.Text = _typeBLStr & " associés"

        'obsolete
        lstEch.Splits(0).DisplayColumns(2).Visible = False
        lstEch.Splits(0).DisplayColumns(3).Visible = False

        ' PrepareGrid and FillArtGrid read this flag to add the lot and use-by columns.
        _isDorsatecFC = gDBConfigMgr.IsDorsatec AndAlso typeDeBon = TypeBon.FactureClient

        MyBase.InitializeDialog()
    End Sub

    ''' <summary>
    ''' Applies the shared grid style to the three grids owned by this form, after the base styling.
    ''' </summary>
    Protected Overrides Sub SetVisualStyle()
        MyBase.SetVisualStyle()

        slCommun.Utils.SetGridVisualStyle(fgCumulModel)
        slCommun.Utils.SetGridVisualStyle(fgDetail)
        slCommun.Utils.SetGridVisualStyle(fgObs)
    End Sub

    ''' <summary>
    ''' For client invoices, reads the client's due date and payment mode. The mode fills the combo
    ''' only when no mode is stored yet (lblModeRegl empty). An unknown client mode leaves the combo
    ''' unselected.
    ''' </summary>
    Protected Overrides Sub LoadDialog()
        If TypeFacture = TypeFact.factureClient Then
            Dim modeRegl As String = Nothing
            Using clientInfo As New cClientFactInfo(Me.idDest)
                clientInfo.GetClientInfo(_dateEchFactureClient, modeRegl)
            End Using
            If lblModeRegl.Text.Length = 0 Then
                If modeRegl Is Nothing Then
                    cbModeRegl.SelectedIndex = -1
                Else
                    cbModeRegl.Text = modeRegl
                End If
            End If
        End If
        ' In entry mode the totals dialog is forced open first, so UcBF.TotalTTC is known before
        ' the client échéance is created from it.
        If _modeSaisie Then
            ChangeFactTot(True)
            If TypeFacture = TypeFact.factureClient Then
                ' A due date of today needs no échéance. Otherwise AddEchFact stores one échéance
                ' for the whole TTC, the échéance view is refetched and the header's ech flag is
                ' set so the due-date list shows. On failure a message is shown and the form stays
                ' open without the échéance.
                If _dateEchFactureClient.Date <> Now.Date Then
                    Try
                        slCommun.SqlUtils.ExecSimpleProc("AddEchFact", "idFact", IdBon, "dateEch", _dateEchFactureClient.ToShortDateString, "montant", UcBF.TotalTTC)
                        DSDetailFA.Fill(dvEchFact.TableViewName)
                        dvBon(0).Item("ech") = True
                        SetEchGridVisibility()
                    Catch ex As Exception
                        slTools.SyvozaMessage.Show("La création de l'échéance a échoué." & vbNewLine & ex.Message, "Échéance non créée", "Création facture")
                    End Try
                End If
            End If
        End If
        ' Runs again for the paths that added no échéance, so the panel layout always matches the
        ' ech flag.
        SetEchGridVisibility()
        MyBase.LoadDialog()
    End Sub

    ''' <summary>
    ''' Shows the due-date list according to the header's ech flag, then lays out pnlOther beside
    ''' gbResult for the four combinations of due dates and payments. Example with Me.Width 1000 and
    ''' both lists: the panel is 339 wide at left 646 and gbResult is 637 wide. With one list the
    ''' panel is 170 wide at 815 and gbResult is 804 wide.
    ''' </summary>
    Private Sub SetEchGridVisibility()
        Dim ech As Boolean
        If dvBon(0).Item("ech") Then
            lstEch.Visible = True
            ech = True
        Else
            lstEch.Visible = False
            ech = False
        End If

        ' Both lists: the payments sit to the right of the due dates inside the panel.
        If ech And lstRegl.Visible Then
            pnlOther.Visible = True
            pnlOther.Width = 339
            pnlOther.Left = Me.Width - 354
            gbResult.Width = Me.Width - 363
            lstRegl.Left = 160
            lblSoldeRegl.Left = 160
        ElseIf ech And Not lstRegl.Visible Then
            pnlOther.Visible = True
            pnlOther.Width = 170
            pnlOther.Left = Me.Width - 185
            gbResult.Width = Me.Width - 196
        ElseIf Not ech And lstRegl.Visible Then
            pnlOther.Visible = True
            pnlOther.Width = 170
            pnlOther.Left = Me.Width - 185
            gbResult.Width = Me.Width - 196
            lstRegl.Left = 3
            lblSoldeRegl.Left = 3
        Else
            pnlOther.Visible = False
            gbResult.Width = fgCumulModel.Width

        End If

    End Sub
    ''' <summary>
    ''' Copies the stored state and payment mode into the labels. Their ValueChanged handlers then
    ''' select the matching combo entries.
    ''' </summary>
    Protected Overrides Sub RefreshPrintModeBoundControls()
        lblEtat.Value = dvBon(0)("etat")
        lblModeRegl.Value = dvBon(0)("ModeRegl")
        MyBase.RefreshPrintModeBoundControls()
    End Sub
    ''' <summary>
    ''' Defines the columns of fgCumulModel, fgDetail and fgObs, then fills the totals footer. In
    ''' both item grids the header cells of the designation columns are merged into one
    ''' "Désignation" range. That range is MergedRanges(0), which the fill methods keep when they
    ''' clear the other merges.
    ''' </summary>
    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()
        With Me.fgCumulModel
            .AllowMerging = AllowMergingEnum.Custom
            .Rows.Count = 1
            .Rows(0).AllowMerging = True
            .Cols.Count = ColDefModel.LastCol
            ' IdMod and IdLivr are hidden keys. IdLivr lets FillModelGrid label each note
            ' subtotal, and the hidden Poids column feeds the printed total weight.
            .Cols(ColDefModel.IdMod).Visible = False
            .Cols(ColDefModel.IdLivr).Visible = False
            .Cols(ColDefModel.Couleur).Visible = chkShowColors.Checked
            .Cols(ColDefModel.Numero).DataType = GetType(String)
            .Cols(ColDefModel.Fourn).DataType = GetType(String)
            .Cols(ColDefModel.Cat).DataType = GetType(String)
            .Cols(ColDefModel.Scat).DataType = GetType(String)
            .Cols(ColDefModel.Model).DataType = GetType(String)
            .Cols(ColDefModel.Couleur).DataType = GetType(String)
            Dim r As CellRange = .GetCellRange(0, ColDefModel.Fourn, 0, ColDefModel.Couleur)
            r.Data = "Désignation"
            .MergedRanges.Add(r)
            .Cols(ColDefModel.Qte).Caption = "Quantité"
            ' The quantity type comes from the global options, so quantities may be whole or
            ' decimal depending on configuration.
            .Cols(ColDefModel.Qte).DataType = gGlobalOptions.QttType
            .Cols(ColDefModel.PAM).Caption = "Px Unit."
            .Cols(ColDefModel.PAM).Format = "c"
            .Cols(ColDefModel.PAM).DataType = GetType(Double)
            .Cols(ColDefModel.PAT).Caption = "Total HT"
            .Cols(ColDefModel.PAT).Format = "c"
            .Cols(ColDefModel.PAT).DataType = GetType(Double)
            .Cols(ColDefModel.txTva).Caption = "tx TVA"
            .Cols(ColDefModel.txTva).Format = "p"
            .Cols(ColDefModel.txTva).DataType = GetType(Double)
            .Cols(ColDefModel.montantTva).Caption = "TVA"
            .Cols(ColDefModel.montantTva).Format = "c"
            .Cols(ColDefModel.montantTva).DataType = GetType(Double)
            .Cols(ColDefModel.TTC).Caption = "Total TTC"
            .Cols(ColDefModel.TTC).Format = "c"
            .Cols(ColDefModel.TTC).DataType = GetType(Double)
            .Cols(ColDefModel.Poids).Caption = "_POIDS"
            .Cols(ColDefModel.Poids).DataType = GetType(Double)
            .Cols(ColDefModel.Poids).Visible = False
            .Cols(ColDefModel.IdMod).Caption = "_IDMOD"
        End With
        With Me.fgDetail
            .AllowMerging = AllowMergingEnum.Custom
            .Rows.Count = 1
            .Rows(0).AllowMerging = True
            .Cols.Count = ColDefBonDetail.LastCol
            .Cols(ColDefBonDetail.IdLivr).Visible = False
            .Cols(ColDefBonDetail.IdArt).Caption = "Ref"
            .Cols(ColDefBonDetail.IdArt).DataType = GetType(Long)
            .Cols(ColDefBonDetail.NumBL).Caption = "N° B.L."
            .Cols(ColDefBonDetail.NumBL).DataType = GetType(String)
            .Cols(ColDefBonDetail.NomFourn).DataType = GetType(String)
            .Cols(ColDefBonDetail.NomCat).DataType = GetType(String)
            .Cols(ColDefBonDetail.NomScat).DataType = GetType(String)
            .Cols(ColDefBonDetail.NomMod).DataType = GetType(String)
            .Cols(ColDefBonDetail.Couleur).DataType = GetType(String)
            .Cols(ColDefBonDetail.Taille).DataType = GetType(String)
            .Cols(ColDefBonDetail.Longueur).DataType = GetType(String)
            .Cols(ColDefBonDetail.Longueur).Visible = gGlobalOptions.UseLongueur
            Dim r As CellRange = .GetCellRange(0, ColDefBonDetail.NomFourn, 0, ColDefBonDetail.Longueur)
            r.Data = "Désignation"
            .MergedRanges.Add(r)
            .Cols(ColDefBonDetail.Quantite).Caption = "Quantité"
            .Cols(ColDefBonDetail.Quantite).DataType = gGlobalOptions.QttType
            .Cols(ColDefBonDetail.Montant).Caption = "Px Unit."
            .Cols(ColDefBonDetail.Montant).Format = "c"
            .Cols(ColDefBonDetail.Montant).DataType = GetType(Double)
            .Cols(ColDefBonDetail.Total).Caption = "Px Total HT"
            .Cols(ColDefBonDetail.Total).Format = "c"
            .Cols(ColDefBonDetail.Total).DataType = GetType(Double)
            .Cols(ColDefBonDetail.txTva).Caption = "tx TVA"
            .Cols(ColDefBonDetail.txTva).Format = "p"
            .Cols(ColDefBonDetail.txTva).DataType = GetType(Double)
            .Cols(ColDefBonDetail.montantTva).Caption = "TVA"
            .Cols(ColDefBonDetail.montantTva).Format = "c"
            .Cols(ColDefBonDetail.montantTva).DataType = GetType(Double)
            .Cols(ColDefBonDetail.TTC).Caption = "Total TTC"
            .Cols(ColDefBonDetail.TTC).Format = "c"
            .Cols(ColDefBonDetail.TTC).DataType = GetType(Double)
            If _isDorsatecFC Then
                .Cols(ColDefBonDetail.Quantite).Caption = "Qtt"
                .Cols(ColDefBonDetail.Lot).Caption = "Lot"
                .Cols(ColDefBonDetail.Lot).DataType = GetType(String)
                .Cols(ColDefBonDetail.Dlu).Caption = "D.L.U.O"
                .Cols(ColDefBonDetail.Dlu).DataType = GetType(String)
            Else
                .Cols(ColDefBonDetail.Lot).Visible = False
                .Cols(ColDefBonDetail.Dlu).Visible = False
            End If
        End With
        With Me.fgObs
            .Rows.Count = 1
            .Cols.Count = 2
            .Cols(ColDefObservations.DescMod).Caption = "Modèle"
            .Cols(ColDefObservations.DescMod).DataType = GetType(String)
            .Cols(ColDefObservations.Observation).Caption = "Observations"
            .Cols(ColDefObservations.Observation).DataType = GetType(String)
        End With
        ' Acte invoices hide the supplier columns. The other modes hide the atypical-flag column
        ' (ColDef.IsAty) of the note list instead.
        If modeDeBon = ModeBon.Acte Then
            Me.fgDetail.Cols(ColDefBonDetail.NomFourn).Visible = False
            Me.fgCumulModel.Cols(ColDefModel.Fourn).Visible = False
        Else
            Me.fgResult.Cols(3).Visible = False
        End If
        Me.fgDetail.Cols(ColDefBonDetail.NumBL).Caption = _colNumCaption
        Me.fgCumulModel.Cols(ColDefModel.Numero).Caption = _colNumCaption
        Me.fgResult.Cols(0).Caption = _colNumCaption
        ' UcBF only displays totals on this form; they change only through ChangeFactTot.
        UcBF.Enabled = False

        ' Fills UcBF from the header row. RefreshTVA and FillReglementsGC read its rates and
        ' TotalTTC.
        RefreshBasFacture()

    End Sub
    ''' <summary>
    ''' Loads every view of DSDetailFA, each filtered on this invoice by DSDetailFA_BeforeFill. Adds
    ''' one fgResult row per linked note, then builds the model, observation and payment displays.
    ''' Returns the number of linked notes.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        DSDetailFA.Fill()

        Dim i As Integer
        Dim dr As C1DataRow
        Dim drow As Row


        For i = 0 To dvDetFactBL.Count - 1
            dr = dvDetFactBL.Item(i)
            drow = fgResult.Rows.Add
            drow.Item(ColDef.IdBon) = dr.Item("idBL")
            drow.Item(ColDef.Numero) = dr.Item("numero")
            drow.Item(ColDef.DateLivr) = dr.Item("dateLivr")
            ' A note without an amount is atypical. Its atypical total is shown instead, and the
            ' row is flagged so ZoomGrid will not open it.
            If dr.Item("montant") Is DBNull.Value Then
                drow.Item(ColDef.Montant) = dr.Item("totAtypique")
                drow.Item(ColDef.IsAty) = True
            Else
                drow.Item(ColDef.Montant) = dr.Item("montant")
                drow.Item(ColDef.IsAty) = False
            End If
            ' Builds the text printed when note observations are requested; each note adds its
            ' observation and a line break.
            _obsBL &= CStr(dr.Item("obs")) & vbNewLine
        Next

        ' With a single note, the per-note and cumulated lines are the same, so the toggle is
        ' hidden.
        If dvDetFactBL.Count = 1 Then
            Me.chkCumulModel.Visible = False
        End If

        FillModelGrid()
        FillObsGrid()
        FillReglementsGC()
        Return dvDetFactBL.Count
    End Function

    ''' <summary>
    ''' Chooses one of four model views from the two check boxes: cumulated or per note, with or
    ''' without colours. Example: cumul off and colours on selects dvDetFactModCoulBL and shows the
    ''' note number column. The view is then fetched, copied into rows, sorted and given per-note
    ''' subtotals (only when numbers show) plus a grand total.
    ''' </summary>
    Private Sub FillModelGrid()
        fgCumulModel.BeginUpdate()
        If chkCumulModel.Checked Then
            If chkShowColors.Checked Then
                _currentDv = dvDetFactModCoul
            Else
                _currentDv = dvDetFactMod
            End If
            Me.fgCumulModel.Cols(ColDefModel.Numero).Visible = False
        Else
            If chkShowColors.Checked Then
                _currentDv = dvDetFactModCoulBL
            Else
                _currentDv = dvDetFactModBL
            End If
            Me.fgCumulModel.Cols(ColDefModel.Numero).Visible = True
        End If
        ' _currentDv was assigned just above, so DSDetailFA2_BeforeFill limits this fill to the
        ' current invoice.
        DSDetailFA2.Fill(_currentDv.TableViewName)

        ' No model lines means the invoice only has atypical notes. The flag set here makes
        ' article printing and weights skip, and the grid is left untouched.
        If _currentDv.Count = 0 Then
            chkCumulModel.Enabled = False
            _isAtypique = True
            fgCumulModel.EndUpdate()
            Exit Sub
        End If

        Dim i As Integer
        ' Keeps the header row and header merge (index 0) but drops rows, subtotal nodes and
        ' merges from earlier fills, because this method runs again whenever a check box changes.
        fgCumulModel.Rows.RemoveRange(1, fgCumulModel.Rows.Count - 1)
        fgCumulModel.Subtotal(AggregateEnum.Clear)
        For i = fgCumulModel.MergedRanges.Count - 1 To 1 Step -1
            fgCumulModel.MergedRanges.RemoveAt(i)
        Next

        Dim dr As C1DataRow
        Dim tRow As Row
        Dim tRange As CellRange
        For i = 0 To _currentDv.Count - 1
            dr = _currentDv.Item(i)
            tRow = Me.fgCumulModel.Rows.Add
            ' The note id and number exist only in the per-note views.
            If Not chkCumulModel.Checked Then
                tRow.Item(ColDefModel.IdLivr) = dr.Item("idLivr")
                tRow.Item(ColDefModel.Numero) = dr.Item("numero")
            End If
            If chkShowColors.Checked Then
                tRow.Item(ColDefModel.Couleur) = dr.Item("nomCoul")
            End If

            tRow.Item(ColDefModel.IdMod) = dr.Item("idMod")
            tRow.Item(ColDefModel.Fourn) = dr.Item("nomFourn")
            tRow.Item(ColDefModel.Cat) = dr.Item("nomcat")
            tRow.Item(ColDefModel.Scat) = dr.Item("nomscat")
            tRow.Item(ColDefModel.Model) = dr.Item("nommod")
            tRow.Item(ColDefModel.Qte) = dr.Item("qte")
            tRow.Item(ColDefModel.PAM) = dr.Item("prixAchat")
            tRow.Item(ColDefModel.Poids) = dr.Item("poids")
            ' Line HT before any discount. RefreshTVA later recomputes VAT and TTC from PAM and
            ' Qte with the discounts applied.
            tRow.Item(ColDefModel.PAT) = CDbl(dr.Item("prixAchat")) * CDec(dr.Item("qte"))
            ' The database stores the rate as a percentage; the grid holds a fraction. Example: 20
            ' becomes 0.2 and shows as 20 % with the "p" format.
            tRow.Item(ColDefModel.txTva) = CDbl(dr.Item("TVA")) / 100
        Next
        With fgCumulModel
            ' Sorts by columns 6 down to 2 (colour, model, sub-category, category, supplier). When
            ' note numbers are visible it then sorts by note id, so the rows of one note become
            ' adjacent before grouping.
            .Sort(SortFlags.Ascending, 6)
            .Sort(SortFlags.Ascending, 5)
            .Sort(SortFlags.Ascending, 4)
            .Sort(SortFlags.Ascending, 3)
            .Sort(SortFlags.Ascending, 2)
            ' Column 1 is the note number, which is visible only in per-note mode.
            If .Cols(1).Visible Then
                .Sort(SortFlags.Ascending, 0)
                .Tree.Column = 1
                ' Adds level-1 subtotals per note number for quantity, HT and weight, with the
                ' caption "Total bon N°{0} du " where {0} is the number.
                .Subtotal(AggregateEnum.Sum, _
                    1, 1, ColDefModel.Qte, "Total bon N°{0} du ")
                .Subtotal(AggregateEnum.Sum, _
                    1, 1, ColDefModel.PAT, "Total bon N°{0} du ")
                .Subtotal(AggregateEnum.Sum, _
                    1, 1, ColDefModel.Poids, "Total bon N°{0} du ")
                Dim idLivr As Integer
                Dim j As Integer
                ' Walks the rows in order. Each data row records its note id, and the next
                ' subtotal node takes that note's delivery date from fgResult column 2 as a
                ' caption suffix. The node's cells 1 to 5 are then merged to show the full text.
                ' This relies on each subtotal node following the data rows of its note.
                For i = 1 To Me.fgCumulModel.Rows.Count - 1
                    If Me.fgCumulModel.Rows(i).IsNode AndAlso CStr(Me.fgCumulModel.Item(i, 1)).StartsWith("Total bon") Then
                        For j = 1 To Me.fgResult.Rows.Count - 1
                            If idLivr = CInt(Me.fgResult.Item(j, ColDef.IdBon)) Then
                                Me.fgCumulModel.Item(i, 1) = CStr(Me.fgCumulModel.Item(i, 1)) & CStr(Me.fgResult.Item(j, 2))
                                Exit For
                            End If
                        Next
                        .Rows(i).AllowMerging = True
                        tRange = Me.fgCumulModel.GetCellRange(i, 1, i, 5)
                        tRange.Data = Me.fgCumulModel.Item(i, 1)
                        .MergedRanges.Add(tRange)
                    Else
                        idLivr = Me.fgCumulModel.Item(i, 0)
                    End If
                Next
            Else
                ' In cumulated mode the tree is attached to the model column.
                .Tree.Column = 5
            End If
            ' Grand total of the whole grid at level 0. The merge below and the printed weight
            ' both read the last row as this total.
            .Subtotal(AggregateEnum.Sum, _
                0, -1, ColDefModel.Qte, "Total")
            .Subtotal(AggregateEnum.Sum, _
                0, -1, ColDefModel.PAT, "Total")
            .Subtotal(AggregateEnum.Sum, _
                0, -1, ColDefModel.Poids, "Total")
            .Rows(.Rows.Count - 1).AllowMerging = True
            tRange = _
                Me.fgCumulModel.GetCellRange(.Rows.Count - 1, 1, .Rows.Count - 1, 5)
            tRange.Data = "Total"
            .MergedRanges.Add(tRange)
            .AutoSizeCols()
            .AutoSizeRows()
            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Lists each model's observations once, taken from the per-note model view. A model id is
    ''' recorded even when its text is empty, so further rows of that model are skipped. Example:
    ''' model 12 present on three notes gives a single row labelled name (category sub-category).
    ''' </summary>
    Private Sub FillObsGrid()
        Dim descMods As New List(Of Integer)
        fgObs.BeginUpdate()
        Dim i As Integer
        Dim dr As C1DataRow
        Dim idMod As Integer
        Dim obs As String
        ' The per-note view may not be loaded yet, for example when the model grid shows cumulated
        ' lines. _currentDv is pointed at it so the BeforeFill filter applies.
        If dvDetFactModBL.Count = 0 Then
            _currentDv = dvDetFactModBL
            DSDetailFA2.Fill(_currentDv.TableViewName)
        End If
        For i = 0 To dvDetFactModBL.Count - 1
            dr = dvDetFactModBL.Item(i)
            idMod = dr.Item("idMod")
            If Not descMods.Contains(idMod) Then
                obs = dr.Item("observations")
                ' Any non-zero length counts as True, so models without observations get no row.
                If obs.Length Then
                    With Me.fgObs.Rows.Add()
                        .Item(0) = String.Format("{0} ({1} {2})", dr.Item("nommod"), dr.Item("nomcat"), dr.Item("nomscat"))
                        .Item(1) = obs
                    End With
                End If
                descMods.Add(idMod)
            End If
        Next
        fgObs.AutoSizeCols()
        fgObs.AutoSizeRows()
        fgObs.EndUpdate()
    End Sub

    ''' <summary>
    ''' Builds the per-article grid used for article printing. It is skipped for atypical invoices,
    ''' and its view is fetched only on first use. Each article line shows HT, VAT and TTC. Per-note
    ''' subtotals are added when note numbers show, then a grand total.
    ''' </summary>
    Private Sub FillArtGrid()
        If _isAtypique Then Exit Sub
        _currentDv = dvDetFactArt
        If _currentDv.Count = 0 Then
            DSDetailFA2.Fill(_currentDv.TableViewName)
        End If

        fgDetail.BeginUpdate()
        fgDetail.Rows.Count = 1
        ' Note numbers show only when the model grid is not cumulated.
        fgDetail.Cols(ColDefBonDetail.NumBL).Visible = Not chkCumulModel.Checked

        Dim i As Integer
        ' Keeps merge 0 (the Désignation header) and removes the merges left by a previous build.
        For i = fgDetail.MergedRanges.Count - 1 To 1 Step -1
            fgDetail.MergedRanges.RemoveAt(i)
        Next
        Dim dr As C1DataRow
        Dim drow As Row
        Dim tRange As CellRange
        For i = 0 To _currentDv.Count - 1
            dr = _currentDv.Item(i)
            drow = Me.fgDetail.Rows.Add()
            drow.Item(ColDefBonDetail.IdLivr) = dr.Item("idLivr")
            drow.Item(ColDefBonDetail.NumBL) = dr.Item("numero")
            drow.Item(ColDefBonDetail.IdArt) = dr.Item("idArt")
            drow.Item(ColDefBonDetail.NomFourn) = dr.Item("nomFourn")
            drow.Item(ColDefBonDetail.NomCat) = dr.Item("nomCat")
            drow.Item(ColDefBonDetail.NomScat) = dr.Item("nomScat")
            drow.Item(ColDefBonDetail.NomMod) = dr.Item("nomMod")
            drow.Item(ColDefBonDetail.Couleur) = dr.Item("couleur")
            drow.Item(ColDefBonDetail.Taille) = dr.Item("taille")
            drow.Item(ColDefBonDetail.Longueur) = dr.Item("longueur")
            drow.Item(ColDefBonDetail.Quantite) = dr.Item("qte")
            drow.Item(ColDefBonDetail.Montant) = dr.Item("prixAchat")
            ' These amounts use plain price times quantity, without the discounts RefreshTVA
            ' applies. Example: price 12.50, quantity 4 and rate 20 give HT 50, VAT 10 and TTC 60.
            Dim tx As Double = CDbl(dr.Item("TVA")) / 100
            Dim pt As Double = CDbl(dr.Item("prixAchat")) * CDbl(dr.Item("qte"))
            drow.Item(ColDefBonDetail.Total) = pt
            drow.Item(ColDefBonDetail.txTva) = tx
            drow.Item(ColDefBonDetail.montantTva) = tx * pt
            drow.Item(ColDefBonDetail.TTC) = (tx + 1) * pt
            If _isDorsatecFC Then
                drow.Item(ColDefBonDetail.Lot) = dr.Item("lot")
                drow.Item(ColDefBonDetail.Dlu) = dr.Item("dateLimiteUtilisation")
            End If
        Next

        With fgDetail
            If .Cols(ColDefBonDetail.NumBL).Visible Then
                .Tree.Column = ColDefBonDetail.NumBL
                .Subtotal(AggregateEnum.Sum, 1, 1, ColDefBonDetail.Quantite, "Total bon N°{0} du ")
                .Subtotal(AggregateEnum.Sum, 1, 1, ColDefBonDetail.Total, "Total bon N°{0} du ")
                .Subtotal(AggregateEnum.Sum, 1, 1, ColDefBonDetail.montantTva, "Total bon N°{0} du ")
                .Subtotal(AggregateEnum.Sum, 1, 1, ColDefBonDetail.TTC, "Total bon N°{0} du ")
                Dim idLivr As Integer
                Dim j As Integer
                For i = 1 To .Rows.Count - 1
                    ' Same labelling as in FillModelGrid: a subtotal node takes the delivery date
                    ' of the note whose id was read from the data row before it. Its columns 1 to
                    ' 9 are then merged.
                    If .Rows(i).IsNode AndAlso CStr(.Item(i, ColDefBonDetail.NumBL)).StartsWith("Total bon") Then
                        For j = 1 To Me.fgResult.Rows.Count - 1
                            If idLivr = CInt(Me.fgResult.Item(j, ColDef.IdBon)) Then
                                .Item(i, ColDefBonDetail.NumBL) = CStr(.Item(i, ColDefBonDetail.NumBL)) & CStr(Me.fgResult.Item(j, 2))
                                Exit For
                            End If
                        Next
                        .Rows(i).AllowMerging = True
                        tRange = .GetCellRange(i, 1, i, 9)
                        tRange.Data = .Item(i, ColDefBonDetail.NumBL)
                        .MergedRanges.Add(tRange)
                    Else
                        idLivr = .Item(i, ColDefBonDetail.IdLivr)
                    End If
                Next
            Else
                .Tree.Column = ColDefBonDetail.NomMod
            End If
            ' Grand totals without grouping. The last row is merged from column 1 to column 9 to
            ' show "Total".
            .Subtotal(AggregateEnum.Sum, -1, -1, ColDefBonDetail.Quantite, "Total")
            .Subtotal(AggregateEnum.Sum, -1, -1, ColDefBonDetail.Total, "Total")
            .Subtotal(AggregateEnum.Sum, -1, -1, ColDefBonDetail.montantTva, "Total")
            .Subtotal(AggregateEnum.Sum, -1, -1, ColDefBonDetail.TTC, "Total")
            .Rows(.Rows.Count - 1).AllowMerging = True
            tRange = .GetCellRange(.Rows.Count - 1, 1, .Rows.Count - 1, 9)
            tRange.Data = "Total"
            .MergedRanges.Add(tRange)
            ' Sorts by colour, model, sub-category and category, in that order of calls.
            .Sort(SortFlags.Ascending, ColDefBonDetail.Couleur)
            .Sort(SortFlags.Ascending, ColDefBonDetail.NomMod)
            .Sort(SortFlags.Ascending, ColDefBonDetail.NomScat)
            .Sort(SortFlags.Ascending, ColDefBonDetail.NomCat)
            .EndUpdate()
            .AutoSizeCols()
        End With
    End Sub

    ''' <summary>
    ''' Lists the payments allocated to a client invoice. Each item is date;payment total;amount
    ''' used, and PostPrintGrid reads the third column back. The balance is TotalTTC minus the
    ''' amounts used. Example: TTC 500 with 200 and 150 used shows a balance of 150. With no item,
    ''' the list and balance are hidden, and SetEchGridVisibility uses that for its layout.
    ''' </summary>
    Private Sub FillReglementsGC()
        lstRegl.ClearItems()
        If typeDeBon = TypeBon.FactureClient Then
            Dim montantRegl As Decimal
            Using cx As New dcReglementDataContext(gDBConfigMgr.cxString)
                Dim q = From r In cx.Reglement Join _
                    rf In cx.Regl_Facts On r.id Equals rf.idRegl _
                    Where rf.idFact = Me.IdBon _
                    Select totalRegl = r.montant, r.dateEncaissement, montant = rf.montant
                For Each o In q
                    lstRegl.AddItem(String.Format("{0:dd/MM/yy};{1:c};{2:c}", o.dateEncaissement, o.totalRegl, o.montant))
                    montantRegl += o.montant
                Next
            End Using
            lblSoldeRegl.Text = String.Format("Solde: {0:c}", Me.UcBF.TotalTTC - montantRegl)
        End If
        If lstRegl.ListCount = 0 Then
            lstRegl.Visible = False
            lblSoldeRegl.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Loads the header amounts into UcBF and the global VAT table. With refreshData the header
    ''' view is refetched first, as is needed after the totals dialog saved new values.
    ''' </summary>
    Private Sub RefreshBasFacture(Optional ByVal refreshData As Boolean = False)
        If refreshData Then
            Dim tvNames As String() = {dvBon.TableViewName}
            DSBon.Fill(tvNames)
        End If
        Dim dr As C1DataRow = dvBon(0)
        Dim i As Integer
        Dim tvas As Double = 0.0
        gTVAMgr.InitTVATable()

        _tvaFixe = dr("tvaFixe")

        ' Sums the five stored VAT amounts. Unless VAT is fixed, each amount is scaled by the
        ' discount, early-payment and para-tax rates, which are stored as percentages. Example: 20
        ' with a 10 % discount and no other rate adds 18.
        For i = 1 To 5
            gTVAMgr.AddAmountFromPos(i, CDbl(dr("montanttva" & i)))
            If _tvaFixe Then
                tvas += CDbl(dr("montanttva" & i))
            Else
                tvas += CDbl(dr("montanttva" & i)) * (1 - CDbl(dr("remise")) / 100) * (1 - CDbl(dr("escompte")) / 100) * (1 + CDbl(dr("taxepara")) / 100)
            End If
        Next

        With Me.UcBF
            .Initialize()
            .TotalHT = dr.Item("montantht")
            .Remise = CDbl(dr.Item("remise")) / 100
            .Escompte = CDbl(dr.Item("escompte")) / 100
            .TP = CDbl(dr.Item("taxepara")) / 100
            .TransportTVA = CDbl(dr.Item("transporttva")) / 100
            .TransportHT = dr.Item("transportht")
            ' Rounded to cents before UcBF recomputes its total.
            .TVA = Math.Round(tvas, 2)
            .RecalculateTotal()
        End With
    End Sub
    ''' <summary>
    ''' On the fill that runs before the form is shown, keeps the starting TTC so WriteLog can
    ''' record the change made during this session.
    ''' </summary>
    Protected Overrides Sub PostFillGrid()
        If Not Visible Then
            initialTotal = Me.UcBF.TotalTTC
            initialQtt = 0
        End If
        RefreshTVA()
        MyBase.PostFillGrid()
    End Sub

    ''' <summary>
    ''' Recomputes VAT and TTC for each data row of the model grid and groups the amounts per rate
    ''' in _tvaDict. Each row uses unit price times quantity, after the discount, early-payment and
    ''' para-tax rates in UcBF. Example: 10 × 3 with a 10 % discount and 2 % early payment gives HT
    ''' 26.46, VAT at 0.2 of 5.292 and TTC 31.752. Subtotal rows are skipped, and their sums are
    ''' rebuilt afterwards.
    ''' </summary>
    Private Sub RefreshTVA()
        With fgCumulModel
            .BeginUpdate()
            _tvaDict = New Dictionary(Of Double, TVAValues)
            For rIndex As Integer = 1 To .Rows.Count - 1
                If .Rows(rIndex).IsNode Then
                    'NOP
                Else
                    Dim tvaRow As Row = .Rows(rIndex)
                    Dim tva As Double = tvaRow.Item(ColDefModel.txTva)
                    Dim montantHT As Double = CDbl(tvaRow.Item(ColDefModel.PAM)) * CDec(tvaRow.Item(ColDefModel.Qte))
                    montantHT = montantHT * (1 - UcBF.Remise) * (1 - UcBF.Escompte) * (1 + UcBF.TP)
                    Dim montantTva As Double = tva * montantHT
                    tvaRow.Item(ColDefModel.montantTva) = montantTva
                    tvaRow.Item(ColDefModel.TTC) = (tva + 1) * montantHT
                    If _tvaDict.ContainsKey(tva) Then
                        _tvaDict.Item(tva).Add(montantTva, montantHT)
                    Else
                        _tvaDict.Item(tva) = New TVAValues(montantTva, montantHT)
                    End If
                End If
            Next

            ' Per-note subtotals exist only when the note number column is shown.
            If .Cols(1).Visible Then
                .Subtotal(AggregateEnum.Sum, 1, 1, ColDefModel.montantTva, "Total bon N°{0} du ")
                .Subtotal(AggregateEnum.Sum, 1, 1, ColDefModel.TTC, "Total bon N°{0} du ")
            End If
            .Subtotal(AggregateEnum.Sum, 0, -1, ColDefModel.montantTva, "Total")
            .Subtotal(AggregateEnum.Sum, 0, -1, ColDefModel.TTC, "Total")
            .AutoSizeCols()
            .AutoSizeRows()
            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Opens the note behind a list row in a read-only detail form that matches the invoice mode.
    ''' Nothing opens in entry mode or for an atypical note.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(ByVal gridRow As Row)
        If Not _modeSaisie And Not CBool(gridRow.Item(ColDef.IsAty)) Then
            Select Case modeDeBon
                Case slBase.ModeBon.Acte
                    Using frm As New slBons.frmDetailBL
                        frm.SetReadOnlyMode()
                        frm.ShowDialog(CInt(gridRow.Item(ColDef.IdBon)), AutoPrintMode.ReadForm)
                    End Using
                Case slBase.ModeBon.Interne
                    Using frm As New slBons.frmDetailBLInterne
                        frm.SetReadOnlyMode()
                        frm.ShowDialog(CInt(gridRow.Item(ColDef.IdBon)), AutoPrintMode.ReadForm)
                    End Using
                Case slBase.ModeBon.Client
                    Using frm As New frmDetailBLClient
                        frm.SetReadOnlyMode()
                        frm.ShowDialog(CInt(gridRow.Item(ColDef.IdBon)), AutoPrintMode.ReadForm)
                    End Using
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Opens the due-date split dialog with the invoice TTC. On OK, the header's ech flag is set by
    ''' whether any échéance remains, and the panel layout is redone.
    ''' </summary>
    Private Sub DispatchFact()
        Using frm As New frmFactDispatch
            If frm.ShowDialog(Me.IdBon, Me.tbNum.Text, Me.TypeFacture, _
                              Me.UcBF.TotalTTC, dvEchFact) = DialogResult.OK Then
                'Echéance(s) modifiée(s)
                If dvEchFact.Count <> 0 Then
                    dvBon(0)("Ech") = True
                Else
                    dvBon(0)("Ech") = False
                End If
                SetEchGridVisibility()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Opens the totals dialog with the current amounts; forceOK is passed in entry mode. On OK the
    ''' header is refetched, VAT lines are recomputed and the échéances are realigned. A single
    ''' échéance takes the new TTC; several go through DispatchFact.
    ''' </summary>
    Private Sub ChangeFactTot(Optional ByVal forceOK As Boolean = False)
        Using frmChangeFactTot As New frmDetailFATot

            If frmChangeFactTot.ShowDialog(IdBon, tbNum.Text, TypeFacture, UcBF.TotalHT, UcBF.Remise, _
                               UcBF.Escompte, UcBF.TP, UcBF.TransportHT, _
                               UcBF.TransportTVA, _tvaFixe, forceOK) = DialogResult.OK Then
                'Calcul total réussi
                'Mettre à jour bas facture
                RefreshBasFacture(True)
                RefreshTVA()
                If _modeSaisie Then
                    btOK.Enabled = True
                Else
                    btClose.Visible = False
                End If

                If dvEchFact.Count = 1 Then
                    dvEchFact(0)("montant") = UcBF.TotalTTC
                ElseIf dvEchFact.Count > 1 Then
                    'Lancer dispatch
                    DispatchFact()
                Else
                    Exit Sub
                End If

            End If
        End Using
    End Sub
    ''' <summary>
    ''' Stores the picker date in the header row as a short date string.
    ''' </summary>
    Private Sub ChangeDate()
        dvBon(0)("dateFact") = CDate(dtpDate.Value).ToShortDateString
    End Sub
    ''' <summary>
    ''' For saved invoices, double-clicking the date asks for a new one. The header row and the
    ''' label both take the result.
    ''' </summary>
    Private Sub ChangeDateConsult()
        Using frmDate As New slTools.frmEnterDate
            If frmDate.ShowDialog(CDate(dvBon(0)("dateFact"))) = DialogResult.OK Then
                Me.dvBon(0)("dateFact") = frmDate.Result
                Me.lblDate.Value = frmDate.Result

            End If

        End Using


    End Sub

    ''' <summary>
    ''' Lets a saved invoice take an earlier number. The number must be below the last one issued by
    ''' the numbering entity's counter (destination for internal credit notes, source otherwise, as
    ''' in SaveDataChanges). It must also be unused among invoices of the same type. Example: with
    ''' 120 as the last issued number, 120 is refused and 118 is accepted if free.
    ''' </summary>
    Private Sub ChangeFactNumber()
        Dim lNum As Integer = Me.tbNum.Value
        If cTools.EnterInteger("Entrez le nouveau numéro de facture", lNum) Then
            Dim dernierNumeroValide As Integer
            If Me.TypeFacture = TypeFact.AvoirInterne Then
                dernierNumeroValide = slCommun.SqlUtils.GetIntegerFromBase( _
                    String.Format("SELECT numero FROM NumBons WHERE type = {0} AND idSrc = {1}", _
                    CInt(TypeNumerotationBon.facture), idDest))
            Else
                dernierNumeroValide = slCommun.SqlUtils.GetIntegerFromBase( _
                    String.Format("SELECT numero FROM NumBons WHERE type = {0} AND idSrc = {1}", _
                                  CInt(TypeNumerotationBon.facture), idSource))
            End If
            If lNum >= dernierNumeroValide Then
                slTools.SyvozaMessage.Show( _
                    String.Format("Le numéro entré est supérieur ou egal au dernier numéro de facture enregistré ({0}).", _
                                  dernierNumeroValide), "L'opération ne peut être effectuée", "Modification facture")
                Exit Sub
            End If
            ' Any non-zero count converts to True, which means the number is taken.
            If slCommun.SqlUtils.GetIntegerFromBase(String.Format( _
                "SELECT count(*) FROM FactureAvoir WHERE type = {0} AND numero = {1}", CInt(TypeFacture), lNum)) Then
                slTools.SyvozaMessage.Show("Ce numéro est déjà utilisé dans une facture.", "L'opération ne peut être effectuée", "Modification facture")
                Exit Sub
            End If
            Me.dvBon(0)("numero") = lNum
            Me.tbNum.Value = lNum
        End If
    End Sub

    ''' <summary>
    ''' Edits the mention, starting from the stored text or the default. VB compares an empty string
    ''' as equal to Nothing, so an empty answer leaves the mention unchanged.
    ''' </summary>
    Private Sub ChangeMentionFacture()
        Dim newMention As String = slTools.cTools.GetMultilineInput("Mention facture", _
                                                                     If(_mention Is Nothing, _mentionDefaut, _mention), 500)
        If newMention <> Nothing Then
            _mention = newMention
            dvBon(0)("mention") = _mention
        End If
    End Sub
    ''' <summary>
    ''' Reports whether a save is needed. Entry mode always counts, after the picker date is copied
    ''' into the header. Pending bound edits are committed first so that HasChanges sees them.
    ''' </summary>
    Protected Overrides Function DataHasChanged() As Boolean
        Dim modified As Boolean = False
        If _modeSaisie Then
            ChangeDate()
            modified = True
        End If

        Me.BindingContext(dvBon).EndCurrentEdit()

        If DSBon.HasChanges Then

            modified = True

        End If
        Me.BindingContext(dvEchFact).EndCurrentEdit()
        If DSDetailFA.HasChanges Then
            modified = True
        End If
        If Me.btClose.Visible = False Then
            modified = True
        End If
        Return modified
    End Function

    ''' <summary>
    ''' Saves everything in one transaction: échéances, a number for a new invoice, the payment mode
    ''' and the header through UpdateFact. Any error rolls the transaction back and is rethrown
    ''' wrapped. Logging and the optional print run only after the commit.
    ''' </summary>
    Protected Overrides Function SaveDataChanges() As Boolean
        Try
            gTxMgr.StartTransaction()
            If DSDetailFA.HasChanges Then
                DSDetailFA.Update()
            End If
            ' An unnumbered invoice gets the next number from the destination's counter for
            ' internal credit notes, and from the source's counter otherwise.
            If dvBon(0).Item("numero") = "-1" Then
                tbNum.Visible = True
                lblNum.Visible = True
                If TypeFacture = TypeFact.AvoirInterne Then
                    'Facture
                    dvBon(0).Item("numero") = slCommun.Utils.CalculateNumBon(TypeNumerotationBon.facture, idDest).ToString()
                Else
                    dvBon(0).Item("numero") = slCommun.Utils.CalculateNumBon(TypeNumerotationBon.facture, idSource).ToString()
                End If
                dvBon(0).EndEdit()
            End If

            ' Client statistics depend on the invoice date. When the date changed, they are
            ' removed here and added again after the header update, both inside the transaction.
            If TypeFacture = TypeFact.factureClient OrElse TypeFacture = TypeFact.AvoirClient Then
                If _dateInit <> CDate(dvBon(0)("dateFact")) Then
                    cStatClient.DeleteStatFact(dvBon(0)("id"))
                End If
            End If

            ' The combo text becomes the stored payment mode. With no selection, the existing
            ' value is kept.
            If TypeFacture = TypeFact.factureClient AndAlso cbModeRegl.SelectedIndex <> -1 Then
                dvBon(0).Item("modeRegl") = cbModeRegl.Text
            End If

            If DSBon.HasChanges Then
                Using pe As New cProcExec("UpdateFact")
                    pe.AddParam("id", dvBon(0)("id"))
                    pe.AddParam("numero", dvBon(0)("numero"))
                    pe.AddParam("ech", dvBon(0)("ech"))
                    pe.AddParam("date", CDate(dvBon(0)("dateFact")).ToShortDateString)
                    pe.AddParam("etat", dvBon(0)("etat"))
                    If dvBon(0)("mention") IsNot Nothing Then
                        pe.AddParam("mention", dvBon(0)("mention"))
                    End If
                    pe.AddParam("modeRegl", dvBon(0)("modeRegl"))

                    pe.Exec()
                End Using
            End If

            If TypeFacture = TypeFact.factureClient OrElse TypeFacture = TypeFact.AvoirClient Then
                If _dateInit <> CDate(dvBon(0)("dateFact")) Then
                    cStatClient.AddStatFact(dvBon(0)("id"))
                End If
            End If

            gTxMgr.CommitTransaction()
        Catch ex As Exception
            gTxMgr.RollbackTransaction()
            Throw New cTools.SyvozaException("Erreur de mise à jour.", ex)
        End Try

        WriteLog()
        ' The print check box is visible only in entry mode, so printing after save happens only
        ' for new invoices.
        If Me.chkPrint.Visible Then
            If Me.chkPrint.Checked Then
                Me.ProcessPrintGrid()
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' In entry mode the invoice row already exists, so cancelling deletes it along with its client
    ''' statistics.
    ''' </summary>
    Protected Overrides Sub CancelDataChanges()
        If _modeSaisie Then
            If TypeFacture = TypeFact.factureClient OrElse TypeFacture = TypeFact.AvoirClient Then
                cStatClient.DeleteStatFact(IdBon)
            End If
            slCommun.SqlUtils.ExecSimpleProc("DeleteFacture", "idBon", IdBon)
        End If
    End Sub

    ''' <summary>
    ''' Creation logs the full TTC; a modification logs the difference from the TTC at load.
    ''' Example: 1200 at load and 1150 now logs -50.
    ''' </summary>
    Protected Overrides Sub WriteLog()
        If _modeSaisie Then
            slCommun.Utils.LogOperation(idSource, _
                               String.Format("Création {0} N°{1} ({2})", typeBonText, tbNum.Text, Me.lblDest.Text), _
                               UcBF.TotalTTC, 0, TypeOperation.Facturation, IdBon, False, False)
        Else
            slCommun.Utils.LogOperation(idSource, _
                               String.Format("Modification {0} N°{1} ({2}) du {3:dd/MM/yy}", typeBonText, tbNum.Text, Me.lblDest.Text, Me.lblDate.Value), _
                               UcBF.TotalTTC - initialTotal, 0, TypeOperation.Facturation, IdBon, False, False)
        End If
    End Sub

    ''' <summary>
    ''' Atypical invoices print only the base list. Otherwise the print option decides. The note and
    ''' model layouts go to the base print as prepared by PrintFactOpt. The article layout sets
    ''' printingDetail for the call so PostPrintGrid prints fgDetail, and a cancel prints nothing.
    ''' </summary>
    Protected Overrides Sub ProcessPrintGrid(ByVal forcePreview As Boolean)
        If _isAtypique Then
            MyBase.ProcessPrintGrid(forcePreview)
        Else
            Select Case PrintFactOpt()
                Case FrmPrintFactOptions.PrintFactOption.BL
                    MyBase.ProcessPrintGrid(forcePreview)
                Case FrmPrintFactOptions.PrintFactOption.Model
                    MyBase.ProcessPrintGrid(forcePreview)
                Case FrmPrintFactOptions.PrintFactOption.Article
                    printingDetail = True
                    MyBase.ProcessPrintGrid(forcePreview)
                    printingDetail = False
                Case FrmPrintFactOptions.PrintFactOption.CancelPrint
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Mail output takes the saved print options without asking and prints an item grid instead of
    ''' the base list. The article detail is built only when printingDetail is already set.
    ''' </summary>
    Protected Overrides Sub EmailGrid()
        skipGridPrint = True
        Using o As New FrmPrintFactOptions
            o.ForceLoadOptions()
            _printObsMod = o.PrintObservationsModeles
            _printObsBL = o.PrintObservationsBL
            _printPoids = o.PrintPoids
            _printTVA = o.PrintTVA
            _noPrintTitle = o.NoTitle
        End Using
        If printingDetail Then
            FillArtGrid()
        End If
        printOptions.docTitle = "Facture"
        MyBase.EmailGrid()
    End Sub
    ''' <summary>
    ''' Same preparation as EmailGrid, without setting the document title.
    ''' </summary>
    Protected Overrides Sub SavePdfGrid(Optional ByVal fileName As String = Nothing)
        skipGridPrint = True
        Using o As New FrmPrintFactOptions
            o.ForceLoadOptions()
            _printObsMod = o.PrintObservationsModeles
            _printObsBL = o.PrintObservationsBL
            _printPoids = o.PrintPoids
            _printTVA = o.PrintTVA
            _noPrintTitle = o.NoTitle
        End Using
        If printingDetail Then
            FillArtGrid()
        End If
        MyBase.SavePdfGrid(fileName)
    End Sub

    ''' <summary>
    ''' Last chosen print layout. It is reused without asking when the form does not print in read
    ''' mode, and it is saved with the dialog options.
    ''' </summary>
    Public LastPrintFactOptions As FrmPrintFactOptions.PrintFactOption = FrmPrintFactOptions.PrintFactOption.CancelPrint
    ''' <summary>
    ''' Returns the print layout. The options dialog is shown when no layout has been chosen yet or
    ''' when the form was opened for reading. OK stores the chosen options and copy count, while
    ''' cancel resets the stored choice and marks the print as cancelled. The layout then sets
    ''' skipGridPrint: the note layout keeps the base list, and the model and article layouts skip
    ''' it so PostPrintGrid adds an item grid.
    ''' </summary>
    Private Function PrintFactOpt() As FrmPrintFactOptions.PrintFactOption
        If LastPrintFactOptions = FrmPrintFactOptions.PrintFactOption.CancelPrint OrElse PrintMode = AutoPrintMode.ReadForm Then
            Using frmOpt As New FrmPrintFactOptions
                frmOpt.PrintObservationsModeles = _printObsMod
                frmOpt.PrintObservationsBL = _printObsBL
                frmOpt.PrintPoids = _printPoids
                frmOpt.PrintTVA = _printTVA
                If LastPrintFactOptions <> 0 Then
                    frmOpt.Result = LastPrintFactOptions
                End If
                If frmOpt.ShowDialog(True) = DialogResult.OK Then
                    NbrPrint = frmOpt.NbrPrint
                    _printObsMod = frmOpt.PrintObservationsModeles
                    _printObsBL = frmOpt.PrintObservationsBL
                    _printPoids = frmOpt.PrintPoids
                    _printTVA = frmOpt.PrintTVA
                    _noPrintTitle = frmOpt.NoTitle
                    LastPrintFactOptions = frmOpt.Result
                Else
                    LastPrintFactOptions = 0
                    PrintCanceled = True
                End If
            End Using
        End If
        Select Case LastPrintFactOptions
            Case FrmPrintFactOptions.PrintFactOption.BL
                skipGridPrint = False
            Case FrmPrintFactOptions.PrintFactOption.Model
                skipGridPrint = True
            Case FrmPrintFactOptions.PrintFactOption.Article
                skipGridPrint = True
                ' The article grid is built here so that it is ready before printing starts.
                FillArtGrid()
        End Select

        Return LastPrintFactOptions
    End Function

    ''' <summary>
    ''' The logo goes in the header only for client and internal invoices.
    ''' </summary>
    Protected Overrides Function IncludeLogoInHeader() As Boolean
        Return Me.ModeDeBon = slBase.ModeBon.Client OrElse Me.ModeDeBon = slBase.ModeBon.Interne
    End Function

    ''' <summary>
    ''' Adjusts the grids for printing; EndProcessPrintGrid undoes each change under the same
    ''' conditions. When an item grid is printed, the supplier columns are hidden. With the global
    ''' hide option, the model grid's total rows are hidden. When VAT is not printed or is zero, the
    ''' rate, VAT and TTC columns are hidden.
    ''' </summary>
    Protected Overrides Sub PrepareGridForPrint()
        If skipGridPrint Then
            fgCumulModel.Cols(ColDefModel.Fourn).Visible = False
            fgDetail.Cols(ColDefBonDetail.NomFourn).Visible = False
        End If
        printOptions.orientation = EPrintMode.Portrait
        If gGlobalOptions.GCHideMontantHTBL Then
            For i As Integer = 1 To fgCumulModel.Rows.Count - 1
                If fgCumulModel.Rows(i).IsNode AndAlso CStr(fgCumulModel.Item(i, 1)).StartsWith("Total") Then
                    fgCumulModel.Rows(i).Visible = False
                End If
            Next
        End If
        If Not _printTVA Or UcBF.TVA = 0 Then
            fgCumulModel.Cols(ColDefModel.txTva).Visible = False
            fgCumulModel.Cols(ColDefModel.montantTva).Visible = False
            fgCumulModel.Cols(ColDefModel.TTC).Visible = False
            fgDetail.Cols(ColDefBonDetail.txTva).Visible = False
            fgDetail.Cols(ColDefBonDetail.montantTva).Visible = False
            fgDetail.Cols(ColDefBonDetail.TTC).Visible = False
        End If
        MyBase.PrepareGridForPrint()
    End Sub

    ''' <summary>
    ''' Restores the supplier columns to their on-screen rule (hidden only for Acte invoices), then
    ''' the total rows and VAT columns.
    ''' </summary>
    Protected Overrides Sub EndProcessPrintGrid()
        If skipGridPrint Then
            fgCumulModel.Cols(ColDefModel.Fourn).Visible = modeDeBon <> ModeBon.Acte
            fgDetail.Cols(ColDefBonDetail.NomFourn).Visible = modeDeBon <> ModeBon.Acte
        End If
        If gGlobalOptions.GCHideMontantHTBL Then
            For i As Integer = 1 To fgCumulModel.Rows.Count - 1
                If fgCumulModel.Rows(i).IsNode AndAlso CStr(fgCumulModel.Item(i, 1)).StartsWith("Total") Then
                    fgCumulModel.Rows(i).Visible = True
                End If
            Next
        End If
        If Not _printTVA Or UcBF.TVA = 0 Then
            fgCumulModel.Cols(ColDefModel.txTva).Visible = True
            fgCumulModel.Cols(ColDefModel.montantTva).Visible = True
            fgCumulModel.Cols(ColDefModel.TTC).Visible = True
            fgDetail.Cols(ColDefBonDetail.txTva).Visible = True
            fgDetail.Cols(ColDefBonDetail.montantTva).Visible = True
            fgDetail.Cols(ColDefBonDetail.TTC).Visible = True
        End If
        MyBase.EndProcessPrintGrid()
    End Sub
    ''' <summary>
    ''' No text header, because PrintHeader builds the header as a table.
    ''' </summary>
    Protected Overrides Function GetTextReportHeader() As String
        Return ""
    End Function

    ''' <summary>
    ''' Builds the address block as a table: one party first, then the number and date, then the
    ''' other party. Acte invoices show the destination, then the source. Client invoices show the
    ''' source, then the client and its invoice details. With a configured logo position, the number
    ''' and date start at row 6 instead of row 0.
    ''' </summary>
    Protected Overrides Sub PrintHeader()
        Dim t As C1.C1Preview.RenderTable
        Select Case Me.ModeDeBon
            Case slBase.ModeBon.Acte
                t = cp.PrepareAdressHeader
                destInfo.FillAdressTable(t, cFournMagInfo.FillAddressTablePosition.First)
                AddHeaderInfo(t)
                sourceInfo.FillAdressTable(t, cFournMagInfo.FillAddressTablePosition.Last)
                cp.AddElement(t)
            Case slBase.ModeBon.Interne
                t = cp.PrepareAdressHeader
                ' Internal invoices put the issuer first. When source and destination are the
                ' same, the recipient's name and address are asked in frmFactSortieStock;
                ' cancelling leaves that side empty.
                If Me.TypeFacture = TypeFact.FactureInterne Then
                    sourceInfo.FillAdressTable(t, cFournMagInfo.FillAddressTablePosition.First)
                    If gGlobalOptions.LogoPosition <> cGlobalOptions.EPositionLogo.Aucun Then
                        If idDest = idSource Then
                            Using fsf As New frmFactSortieStock
                                If fsf.ShowDialog() = DialogResult.OK Then
                                    cFournMagInfo.FillSimpleAdressTable(t, fsf.Nom, fsf.Societe & vbNewLine & fsf.Adresse)
                                End If
                            End Using
                        Else
                            destInfo.FillAdressTable(t, cFournMagInfo.FillAddressTablePosition.Last)
                        End If
                        AddHeaderInfo(t, 6)
                    Else
                        AddHeaderInfo(t)
                        If idDest = idSource Then
                            Using fsf As New frmFactSortieStock
                                If fsf.ShowDialog() = DialogResult.OK Then
                                    cFournMagInfo.FillSimpleAdressTable(t, fsf.Nom, fsf.Societe & vbNewLine & fsf.Adresse)
                                End If
                            End Using
                        Else
                            destInfo.FillAdressTable(t, cFournMagInfo.FillAddressTablePosition.Last)
                        End If
                    End If
                Else
                    ' Internal credit notes put the destination first and the source last.
                    destInfo.FillAdressTable(t, cFournMagInfo.FillAddressTablePosition.First)
                    If gGlobalOptions.LogoPosition <> cGlobalOptions.EPositionLogo.Aucun Then
                        sourceInfo.FillAdressTable(t, cFournMagInfo.FillAddressTablePosition.Last)
                        AddHeaderInfo(t, 6)
                    Else
                        AddHeaderInfo(t)
                        sourceInfo.FillAdressTable(t, cFournMagInfo.FillAddressTablePosition.Last)
                    End If
                End If
                cp.AddElement(t)
            Case slBase.ModeBon.Client
                t = cp.PrepareAdressHeader
                sourceInfo.FillAdressTable(t, cFournMagInfo.FillAddressTablePosition.First)
                If gGlobalOptions.LogoPosition <> -1 Then
                    destInfo.FillAdressTable(t, cFournMagInfo.FillAddressTablePosition.Last)
                    AddHeaderInfo(t, 6)
                Else
                    AddHeaderInfo(t)
                    destInfo.FillAdressTable(t, cFournMagInfo.FillAddressTablePosition.Last)
                End If
                destInfo.AddClientFactInfo(t)
                cp.AddElement(t)
        End Select
        MyBase.PrintHeader()
    End Sub

    ''' <summary>
    ''' Mail goes to the billing address of the party labelled as receiver in InitializeDialog. That
    ''' is the destination for internal and client invoices and the source for internal credit
    ''' notes; the other types get no address.
    ''' </summary>
    Protected Overrides Function GetEmailDestination() As String
        Select Case ModeDeBon
            Case slBase.ModeBon.Interne
                If TypeFacture = TypeFact.FactureInterne Then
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
    ''' Writes the document word with "N°" and the number, then the date, in columns 1 and 2
    ''' starting at row r. The word is what cTools.SubstringBeforeFirst returns for typeBonText and
    ''' a space. Starting at row 0, rows 2 to 5 of column 1 get a single space. Starting at row 6, r
    ''' reaches 8 and nothing is padded.
    ''' </summary>
    Private Sub AddHeaderInfo(ByVal adressTable As C1.C1Preview.RenderTable, Optional ByVal r As Integer = 0)
        With adressTable
            .Cells(r, 1).Text = cTools.SubstringBeforeFirst(typeBonText, " ") & " N°"
            .Cells(r, 2).Text = tbNum.Text
            r += 1
            .Cells(r, 1).Text = "Date:"
            ' In entry mode the date is not saved yet, so the picker value is printed.
            If _modeSaisie Then
                .Cells(r, 2).Text = CDate(dtpDate.Value).ToShortDateString()
            Else
                .Cells(r, 2).Text = lblDate.Value
            End If
            r += 1
            If r < 6 Then
                .Cells(r, 1).Text = " "
                r += 1
                .Cells(r, 1).Text = " "
                r += 1
                .Cells(r, 1).Text = " "
                r += 1
                .Cells(r, 1).Text = " "
            End If
        End With
    End Sub

    ''' <summary>
    ''' Adds content after the base print: the item grid when the base list was skipped, the total
    ''' weight, model and note observations and a VAT split. It then adds the footer with mention,
    ''' payment terms, due dates, payments and balance, next to the totals grid.
    ''' </summary>
    Protected Overrides Sub PostPrintGrid()
        If Not _isAtypique AndAlso skipGridPrint Then
            cp.NewLine(6)
            If printingDetail Then
                cp.AddGrid(fgDetail, CGridPrinter.PrintGridPosition.Center)
            Else
                cp.AddGrid(fgCumulModel, CGridPrinter.PrintGridPosition.Center)
            End If
        End If
        If _printPoids AndAlso Not _isAtypique Then
            ' The last row of the model grid is the grand total, and its weight is printed as
            ' grams or kilograms. Example: 2500 prints as 2.50 Kg and 750 as 750 g, with
            ' separators that follow the culture.
            Dim p As Double = fgCumulModel.Item(fgCumulModel.Rows.Count - 1, ColDefModel.Poids)
            cp.NewLine(3)
            If p >= 1000 Then
                cp.AddText(String.Format("Poids total: {0:#,##0.00} Kg", p / 1000))
            Else
                cp.AddText(String.Format("Poids total: {0:#,##0} g", p))
            End If
        End If
        ' Row 0 is the header, so more than one row means at least one observation.
        If _printObsMod AndAlso fgObs.Rows.Count > 1 Then
            cp.NewLine(3)
            cp.AddText("Observations", CGridPrinter.PrintStyleEnum.Grid)
            cp.AddGrid(fgObs, CGridPrinter.PrintGridPosition.Center)
        End If
        If _printObsBL AndAlso _obsBL.Length Then
            cp.NewLine(3)
            cp.AddText(_obsBL)
        End If
        'Répartition TVA
        If _tvaDict.Count > 1 And Me.UcBF.TVA <> 0 Then
            cp.NewLine(3)
            cp.AddText("Répartition TVA:", CGridPrinter.PrintStyleEnum.Grid)
            For Each dr As KeyValuePair(Of Double, TVAValues) In _tvaDict
                cp.AddText(String.Format("   Taux: {0:p} - Montant HT: {1:c} - Montant TVA: {2:c}", dr.Key, dr.Value.ht, dr.Value.tva))
            Next
        End If
        Dim tablefooter As RenderTable = cp.PrepareBasFacture()
        ' Non-Acte invoices start the footer with the mention (stored or default) and a blank row.
        If Me.ModeDeBon <> slBase.ModeBon.Acte Then
            tablefooter.Cells(0, 0).Text = If(_mention Is Nothing, _mentionDefaut, _mention)
            tablefooter.Cells(1, 0).Text = " "
        End If

        Dim moderegltxt As String = ""
        ' A mode of "Aucun" or a null mode prints no payment-mode line.
        If lblModeRegl.Value IsNot DBNull.Value AndAlso CStr(lblModeRegl.Value) <> "Aucun" Then
            moderegltxt = "Règlement: " & CStr(lblModeRegl.Value) & vbNewLine
        End If

        If dvEchFact.Count <> 0 Then
            moderegltxt &= "Échéance(s): "
            For i As Integer = 0 To dvEchFact.Count - 1
                moderegltxt &= String.Format("{0:dd/MM/yy}: {1:c}; ", CDate(dvEchFact.Item(i)("dateEch")), dvEchFact.Item(i)("montant"))
            Next
        End If

        If moderegltxt.Length <> 0 Then
            ' Writing at index Rows.Count places each block below the current footer content, and
            ' each block is followed by a blank row.
            tablefooter.Cells(tablefooter.Rows.Count, 0).Text = moderegltxt
            tablefooter.Cells(tablefooter.Rows.Count + 1, 0).Text = " "
        End If

        If lstRegl.ListCount <> 0 Then
            Dim regltxt As String = "Règlements:" & vbNewLine

            Dim montantRegle As Decimal

            For index As Integer = 0 To lstRegl.ListCount - 1
                regltxt &= String.Format("Date: {0} - Montant règlement: {1} - Montant utilisé: {2}" & vbNewLine, lstRegl.GetItemText(index, 0), lstRegl.GetItemText(index, 1), lstRegl.GetItemText(index, 2))
                ' The used amount is read back from the list text with the € sign removed, and
                ' CDec parses it with the current culture.
                montantRegle += CDec(lstRegl.GetItemText(index, 2).Replace("€", "").Trim())
            Next
            tablefooter.Cells(tablefooter.Rows.Count, 0).Text = regltxt
            tablefooter.Cells(tablefooter.Rows.Count + 1, 0).Text = String.Format("Solde facture: {0:c}", Me.UcBF.TotalTTC - montantRegle)
            tablefooter.Cells(tablefooter.Rows.Count + 2, 0).Text = " "
        End If
        cp.AddTableGridWithoutBreak(tablefooter, tablefooter.Rows.Count, 0, UcBF.Grid)
        ' The last footer row gets all borders set to LineDef.Default.
        tablefooter.Cells(tablefooter.Rows.Count - 1, 0).Style.Borders.All = LineDef.Default
        cp.AddElementToBottom(tablefooter)
        ' Footer information comes from the destination for internal credit notes, and from the
        ' source otherwise.
        If Me.ModeDeBon <> slBase.ModeBon.Acte Then
            If TypeFacture = TypeFact.AvoirInterne Then

                destInfo.AddInfoToFooter(cp)

            Else
                sourceInfo.AddInfoToFooter(cp)

            End If
        End If
    End Sub

    Private Sub btDispatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDispatch.Click
        DispatchFact()
    End Sub

    ''' <summary>
    ''' Acts only once the form is shown: rebuilds the model grid in the other mode and recomputes
    ''' its VAT.
    ''' </summary>
    Private Sub chkCumulModel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCumulModel.CheckedChanged
        If Visible Then
            FillModelGrid()
            RefreshTVA()
        End If
    End Sub

    ''' <summary>
    ''' Also shows or hides the colour column to match the check box.
    ''' </summary>
    Private Sub chkShowColors_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowColors.CheckedChanged
        If Visible Then
            FillModelGrid()
            RefreshTVA()
            Me.fgCumulModel.Cols(ColDefModel.Couleur).Visible = chkShowColors.Checked
        End If
    End Sub

    Private Sub btChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChange.Click
        ChangeFactTot()
    End Sub

    ''' <summary>
    ''' Ignored while the form initializes; afterwards each picker change is written to the header
    ''' row.
    ''' </summary>
    Private Sub dtpDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpDate.ValueChanged
        If Not initializingForm Then
            ChangeDate()
        End If
    End Sub

    Private Sub lblDate_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDate.DoubleClick
        ChangeDateConsult()
    End Sub

    ''' <summary>
    ''' Mirrors the stored state into the combo. Changing stops cbEtat_SelectedValueChanged from
    ''' writing it back.
    ''' </summary>
    Private Sub lblEtat_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblEtat.ValueChanged
        If Not Changing And lblEtat.Value IsNot DBNull.Value Then
            Changing = True
            Me.cbEtat.SelectedValue = CInt(lblEtat.Value)
            Changing = False
        End If
    End Sub

    ''' <summary>
    ''' The combo choice goes into lblEtat. Changing blocks the echo from lblEtat_ValueChanged, and
    ''' no write happens during initialization.
    ''' </summary>
    Private Sub cbEtat_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbEtat.SelectedValueChanged
        If Not Changing And Not initializingForm Then
            Changing = True
            lblEtat.Value = cbEtat.SelectedValue
            Changing = False
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the stored payment mode into the combo text, guarded by Changing like the state
    ''' pair.
    ''' </summary>
    Private Sub lblModeRegl_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblModeRegl.ValueChanged
        If Not Changing And lblModeRegl.Value IsNot DBNull.Value Then
            Changing = True
            Me.cbModeRegl.Text = lblModeRegl.Value.ToString
            Changing = False
        End If
    End Sub

    ''' <summary>
    ''' The combo text goes into lblModeRegl, which PostPrintGrid prints as the payment mode.
    ''' </summary>
    Private Sub cbModeRegl_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbModeRegl.SelectedValueChanged
        If Not Changing And Not initializingForm Then
            Changing = True
            lblModeRegl.Value = Me.cbModeRegl.Text
            Changing = False
        End If
    End Sub

    Private Sub btChangeNum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChangeNum.Click
        ChangeFactNumber()
    End Sub

    Private Sub btMention_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMention.Click
        ChangeMentionFacture()
    End Sub

    ''' <summary>
    ''' Limits the note view (when it is requested) and the due-date view to this invoice. The
    ''' due-date filter is always added, including for fills that name only the due-date view.
    ''' </summary>
    Private Sub DSDetailFA_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSDetailFA.BeforeFill
        If e.TableViewNames.Contains(dvDetFactBL.TableViewName) Then
            e.Filter.Add(New C1.Data.FilterCondition(Me.DSDetailFA,
                                                     dvDetFactBL.TableViewName,
                                                     "idFact = " & Me.IdBon))
        End If
        e.Filter.Add(New C1.Data.FilterCondition(Me.DSDetailFA,
                                                     dvEchFact.TableViewName,
                                                     "idFact = " & Me.IdBon))
    End Sub

    ''' <summary>
    ''' Every fill of this data set is limited to the invoice on the view named by _currentDv,
    ''' whatever views the caller asked for.
    ''' </summary>
    Private Sub DSDetailFA2_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSDetailFA2.BeforeFill
        e.Filter.Add(New C1.Data.FilterCondition(Me.DSDetailFA2,
                                                 _currentDv.TableViewName,
                                                 "idFact = " & Me.IdBon))
    End Sub

    ''' <summary>
    ''' A cancelled print choice is saved as the model layout, so the next automatic print has a
    ''' layout to use.
    ''' </summary>
    Protected Overrides Sub SaveDialogOptions()
        MyBase.SaveDialogOptions()
        If LastPrintFactOptions = FrmPrintFactOptions.PrintFactOption.CancelPrint Then
            LastPrintFactOptions = FrmPrintFactOptions.PrintFactOption.Model
        End If
        gDialogOptMgr.SetOption(Me, "PrintObs", _printObsMod.ToString)
        gDialogOptMgr.SetOption(Me, "PrintPoids", _printPoids.ToString)
        gDialogOptMgr.SetOption(Me, "PrintObsBL", _printObsBL.ToString)
        gDialogOptMgr.SetOption(Me, "LastPrintFactOpt", CStr(CInt(LastPrintFactOptions)))
        gDialogOptMgr.SetOption(Me, chkPrint)
        gDialogOptMgr.SetOption(Me, chkShowColors)
        gDialogOptMgr.SetOption(Me, chkCumulModel)
    End Sub
    ''' <summary>
    ''' Restores the print flags and the last layout. _printTVA and the title flag are not stored
    ''' here and come only from the options dialog.
    ''' </summary>
    Protected Overrides Sub LoadDialogOptions()
        MyBase.LoadDialogOptions()
        _printObsMod = CBool(gDialogOptMgr.GetOption(Me, "PrintObs", "False"))
        _printPoids = CBool(gDialogOptMgr.GetOption(Me, "PrintPoids", "False"))
        _printObsBL = CBool(gDialogOptMgr.GetOption(Me, "PrintObsBL", "False"))
        LastPrintFactOptions = CInt(gDialogOptMgr.GetOption(Me, "LastPrintFactOpt", "2"))
        gDialogOptMgr.GetOption(Me, chkPrint, True)
        gDialogOptMgr.GetOption(Me, chkShowColors, False)
        gDialogOptMgr.GetOption(Me, chkCumulModel, False)
    End Sub
End Class
